<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Pnl_Control = New System.Windows.Forms.Panel
        Me.Opt_Rectangle = New System.Windows.Forms.RadioButton
        Me.Opt_Blue = New System.Windows.Forms.RadioButton
        Me.Opt_Green = New System.Windows.Forms.RadioButton
        Me.Opt_Red = New System.Windows.Forms.RadioButton
        Me.Opt_Noise = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Nud_MaxAngle = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Nud_MinSize = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.Btn_End = New System.Windows.Forms.Button
        Me.Nud_Binary = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Pic_Out = New System.Windows.Forms.PictureBox
        Me.Pic_Src = New System.Windows.Forms.PictureBox
        Me.Pnl_Control.SuspendLayout()
        CType(Me.Nud_MaxAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Nud_MinSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Nud_Binary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Out, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Src, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pnl_Control
        '
        Me.Pnl_Control.Controls.Add(Me.Opt_Rectangle)
        Me.Pnl_Control.Controls.Add(Me.Opt_Blue)
        Me.Pnl_Control.Controls.Add(Me.Opt_Green)
        Me.Pnl_Control.Controls.Add(Me.Opt_Red)
        Me.Pnl_Control.Controls.Add(Me.Opt_Noise)
        Me.Pnl_Control.Controls.Add(Me.Label4)
        Me.Pnl_Control.Controls.Add(Me.Nud_MaxAngle)
        Me.Pnl_Control.Controls.Add(Me.Label3)
        Me.Pnl_Control.Controls.Add(Me.Nud_MinSize)
        Me.Pnl_Control.Controls.Add(Me.Label2)
        Me.Pnl_Control.Controls.Add(Me.Btn_End)
        Me.Pnl_Control.Controls.Add(Me.Nud_Binary)
        Me.Pnl_Control.Controls.Add(Me.Label1)
        Me.Pnl_Control.Dock = System.Windows.Forms.DockStyle.Right
        Me.Pnl_Control.Location = New System.Drawing.Point(266, 0)
        Me.Pnl_Control.Name = "Pnl_Control"
        Me.Pnl_Control.Size = New System.Drawing.Size(112, 287)
        Me.Pnl_Control.TabIndex = 7
        '
        'Opt_Rectangle
        '
        Me.Opt_Rectangle.AutoSize = True
        Me.Opt_Rectangle.Location = New System.Drawing.Point(16, 232)
        Me.Opt_Rectangle.Name = "Opt_Rectangle"
        Me.Opt_Rectangle.Size = New System.Drawing.Size(83, 16)
        Me.Opt_Rectangle.TabIndex = 16
        Me.Opt_Rectangle.Text = "角度補正後"
        Me.Opt_Rectangle.UseVisualStyleBackColor = True
        '
        'Opt_Blue
        '
        Me.Opt_Blue.AutoSize = True
        Me.Opt_Blue.Location = New System.Drawing.Point(16, 216)
        Me.Opt_Blue.Name = "Opt_Blue"
        Me.Opt_Blue.Size = New System.Drawing.Size(81, 16)
        Me.Opt_Blue.TabIndex = 16
        Me.Opt_Blue.Text = "青チャンネル"
        Me.Opt_Blue.UseVisualStyleBackColor = True
        '
        'Opt_Green
        '
        Me.Opt_Green.AutoSize = True
        Me.Opt_Green.Location = New System.Drawing.Point(16, 200)
        Me.Opt_Green.Name = "Opt_Green"
        Me.Opt_Green.Size = New System.Drawing.Size(81, 16)
        Me.Opt_Green.TabIndex = 17
        Me.Opt_Green.Text = "緑チャンネル"
        Me.Opt_Green.UseVisualStyleBackColor = True
        '
        'Opt_Red
        '
        Me.Opt_Red.AutoSize = True
        Me.Opt_Red.Location = New System.Drawing.Point(16, 184)
        Me.Opt_Red.Name = "Opt_Red"
        Me.Opt_Red.Size = New System.Drawing.Size(81, 16)
        Me.Opt_Red.TabIndex = 18
        Me.Opt_Red.Text = "赤チャンネル"
        Me.Opt_Red.UseVisualStyleBackColor = True
        '
        'Opt_Noise
        '
        Me.Opt_Noise.AutoSize = True
        Me.Opt_Noise.Checked = True
        Me.Opt_Noise.Location = New System.Drawing.Point(16, 168)
        Me.Opt_Noise.Name = "Opt_Noise"
        Me.Opt_Noise.Size = New System.Drawing.Size(86, 16)
        Me.Opt_Noise.TabIndex = 15
        Me.Opt_Noise.TabStop = True
        Me.Opt_Noise.Text = "ノイズ除去後"
        Me.Opt_Noise.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 12)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "出力画像(右)"
        '
        'Nud_MaxAngle
        '
        Me.Nud_MaxAngle.Location = New System.Drawing.Point(40, 120)
        Me.Nud_MaxAngle.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.Nud_MaxAngle.Name = "Nud_MaxAngle"
        Me.Nud_MaxAngle.Size = New System.Drawing.Size(64, 19)
        Me.Nud_MaxAngle.TabIndex = 7
        Me.Nud_MaxAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Nud_MaxAngle.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "最大角度誤差"
        '
        'Nud_MinSize
        '
        Me.Nud_MinSize.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Nud_MinSize.Location = New System.Drawing.Point(40, 72)
        Me.Nud_MinSize.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.Nud_MinSize.Name = "Nud_MinSize"
        Me.Nud_MinSize.Size = New System.Drawing.Size(64, 19)
        Me.Nud_MinSize.TabIndex = 5
        Me.Nud_MinSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Nud_MinSize.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "最小矩形サイズ"
        '
        'Btn_End
        '
        Me.Btn_End.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Btn_End.Location = New System.Drawing.Point(0, 263)
        Me.Btn_End.Name = "Btn_End"
        Me.Btn_End.Size = New System.Drawing.Size(112, 24)
        Me.Btn_End.TabIndex = 3
        Me.Btn_End.Text = "終了"
        Me.Btn_End.UseVisualStyleBackColor = True
        '
        'Nud_Binary
        '
        Me.Nud_Binary.Location = New System.Drawing.Point(40, 24)
        Me.Nud_Binary.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.Nud_Binary.Name = "Nud_Binary"
        Me.Nud_Binary.Size = New System.Drawing.Size(64, 19)
        Me.Nud_Binary.TabIndex = 2
        Me.Nud_Binary.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Nud_Binary.Value = New Decimal(New Integer() {130, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "二値化しきい値"
        '
        'Pic_Out
        '
        Me.Pic_Out.BackColor = System.Drawing.Color.Black
        Me.Pic_Out.Location = New System.Drawing.Point(32, 16)
        Me.Pic_Out.Name = "Pic_Out"
        Me.Pic_Out.Size = New System.Drawing.Size(120, 104)
        Me.Pic_Out.TabIndex = 6
        Me.Pic_Out.TabStop = False
        '
        'Pic_Src
        '
        Me.Pic_Src.BackColor = System.Drawing.Color.White
        Me.Pic_Src.Location = New System.Drawing.Point(0, 0)
        Me.Pic_Src.Name = "Pic_Src"
        Me.Pic_Src.Size = New System.Drawing.Size(120, 104)
        Me.Pic_Src.TabIndex = 5
        Me.Pic_Src.TabStop = False
        '
        'Frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 287)
        Me.Controls.Add(Me.Pnl_Control)
        Me.Controls.Add(Me.Pic_Out)
        Me.Controls.Add(Me.Pic_Src)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(384, 310)
        Me.Name = "Frm_Main"
        Me.Text = "Form1"
        Me.Pnl_Control.ResumeLayout(False)
        Me.Pnl_Control.PerformLayout()
        CType(Me.Nud_MaxAngle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Nud_MinSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Nud_Binary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Out, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Src, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pnl_Control As System.Windows.Forms.Panel
    Friend WithEvents Opt_Rectangle As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Blue As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Green As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Red As System.Windows.Forms.RadioButton
    Friend WithEvents Opt_Noise As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Nud_MaxAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Nud_MinSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_End As System.Windows.Forms.Button
    Friend WithEvents Nud_Binary As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Pic_Out As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Src As System.Windows.Forms.PictureBox

End Class
