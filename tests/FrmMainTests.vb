Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs Frm_Main as the program does (Application.Run), on Debian's OpenCV with the camera stand-in
''' serving a 640x480 frame made here. A WinForms timer, which ticks inside the loop's DoEvents,
''' plays the user: on tick N it runs step N, and after the last step it presses 終了.
''' </summary>
Public Class FrmMainTests
    ' The rectangle's colour: red and blue above the default threshold of 130, green below it.
    Private Shared ReadOnly RectColour As Color = Color.FromArgb(220, 60, 200)

    ' A 140x90 rectangle turned by 8 degrees about the frame's centre: area 12600.
    Private Shared Function Rectangle(ByVal X As Double, ByVal Y As Double) As Boolean
        ' Rotates the point by minus 8 degrees into the rectangle's own axes and tests it against
        ' the half sizes 70 and 45. For example, (0, 0) is inside, while (80, 0) gives 80·cos 8° ≈
        ' 79.2, which is over 70, so it is outside.
        Dim A As Double = 8 * Math.PI / 180
        Return Math.Abs(X * Math.Cos(A) + Y * Math.Sin(A)) < 70 AndAlso Math.Abs(-X * Math.Sin(A) + Y * Math.Cos(A)) < 45
    End Function

    ' Writes one PPM frame, the shape in RectColour on white, into a new folder (none for Nothing).
    Private Shared Function MakeFrames(ByVal Shape As Func(Of Double, Double, Boolean)) As String
        ' A random folder name gives each run its own frame folder; Run hands this folder to the
        ' form through CAMERA_FRAMES.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Folder)
        ' NoCamera_ShowsTheMessage_ThenCloses passes Nothing to get an empty folder with no frame
        ' in it.
        If Shape Is Nothing Then Return Folder
        ' Binary PPM: the header "P6 width height maxval" is followed by 3 raw bytes per pixel in
        ' R, G, B order, row by row from the top, so 640·480·3 = 921600 data bytes.
        Dim Data As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("P6 640 480 255" & vbLf))
        For Y As Integer = 0 To 479
            For X As Integer = 0 To 639
                ' The shape is given coordinates relative to the frame's centre, so pixel (320,
                ' 240) is tested as (0, 0).
                Dim C As Color = If(Shape(X - 320, Y - 240), RectColour, Color.White)
                Data.AddRange({C.R, C.G, C.B})
            Next
        Next
        File.WriteAllBytes(Path.Combine(Folder, "frame.ppm"), Data.ToArray())
        Return Folder
    End Function

    Private Shared Function Find(Of T As Control)(ByVal Form As Form, ByVal Name As String) As T
        ' Searches every descendant; indexing (0) throws when no control has the name, which fails
        ' the step.
        Return CType(Form.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Function Pixel(ByVal Form As Form, ByVal Picture As String, ByVal X As Integer, ByVal Y As Integer) As Integer
        ' Compares ARGB integers, because Color equality also compares names and would tell
        ' Color.White apart from an equal pixel.
        Return CType(Find(Of PictureBox)(Form, Picture).Image, Bitmap).GetPixel(X, Y).ToArgb()
    End Function

    ' Counts the pure green pixels of the left picture.
    Private Shared Function GreenPixels(ByVal Form As Form) As Integer
        Dim Bmp As Bitmap = CType(Find(Of PictureBox)(Form, "Pic_Src").Image, Bitmap)
        Dim Count As Integer = 0
        For Y As Integer = 0 To Bmp.Height - 1
            For X As Integer = 0 To Bmp.Width - 1
                ' Lime is (0, 255, 0), the pure green that GreenPixels counts.
                If Bmp.GetPixel(X, Y).ToArgb() = Color.Lime.ToArgb() Then Count += 1
            Next
        Next
        Return Count
    End Function

    ' Under Mono a form's timer ticked only on the first thread that ran a form, so every form is made
    ' and run on this one thread.
    Private Shared ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    ''' <summary>
    ''' The shared initialiser starts the thread the first time the class is used.
    ''' </summary>
    Private Shared ReadOnly UI As Thread = StartUI()

    Private Shared Function StartUI() As Thread
        Dim T As New Thread(Sub()
                                ' Waits for each queued action and runs them one at a time, in the
                                ' order they were added.
                                For Each Item As Action In Work.GetConsumingEnumerable()
                                    Item()
                                Next
                            End Sub)
        ' WinForms expects its UI thread to be a single-threaded apartment.
        T.SetApartmentState(ApartmentState.STA)
        ' Being a background thread, it does not keep the test process alive.
        T.IsBackground = True
        T.Start()
        Return T
    End Function

    ' Runs the form until it closes; fails if it is still open 20 s after the last step.
    Private Shared Function Run(ByVal Frames As String, ByVal ParamArray Steps() As Action(Of Frm_Main)) As Frm_Main
        ' Set before the action is queued, so it holds when the form is made on the UI thread.
        Environment.SetEnvironmentVariable("CAMERA_FRAMES", Frames)
        ' Form and Failure are written on the UI thread and only read here after Closed has been
        ' waited on.
        Dim Form As Frm_Main = Nothing, Failure As Exception = Nothing, Closed As New ManualResetEvent(False)
        Work.Add(
            Sub()
                Form = New Frm_Main()
                Dim Ticks As Integer = 0
                Dim Timer As New Windows.Forms.Timer With {.Interval = 150}
                AddHandler Timer.Tick,
                    Sub()
                        Ticks += 1
                        Try
                            ' Tick N runs Steps(N-1). With 2 steps, ticks 1 and 2 run them, tick 3
                            ' clicks Btn_End, and later ticks do nothing.
                            If Ticks <= Steps.Length Then
                                Steps(Ticks - 1)(Form)
                            ElseIf Ticks = Steps.Length + 1 AndAlso Not Form.IsDisposed Then
                                Find(Of Button)(Form, "Btn_End").PerformClick()
                            End If
                        Catch Ex As Exception
                            ' Keeps only the first failure. Setting Ticks to Steps.Length makes
                            ' the next tick Steps.Length + 1, so the remaining steps are skipped
                            ' and the form is closed.
                            If Failure Is Nothing Then Failure = Ex
                            Ticks = Steps.Length
                        End Try
                    End Sub
                Timer.Start()
                ' Blocks until the form closes; the timer is disposed only after that.
                Application.Run(Form)
                Timer.Dispose()
                Closed.Set()
            End Sub)
        ' Allows 20 s plus one interval per step, e.g. 20450 ms for 3 steps.
        Dim InTime As Boolean = Closed.WaitOne(20000 + 150 * Steps.Length)
        If Not InTime Then
            ' On a timeout, clears the form's private mIsRunning field through reflection and
            ' waits up to 5 s more before reporting.
            GetType(Frm_Main).GetField("mIsRunning", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, False)
            Closed.WaitOne(5000)
        End If
        ' A step's failure is reported ahead of the timeout, with the original exception as the
        ' inner one.
        If Failure IsNot Nothing Then Throw New Exception("A step failed.", Failure)
        Assert.True(InTime, "The form did not close.")
        Return Form
    End Function

    <Fact>
    Public Sub Start_SizesPicturesAndWindowFromTheFrame_AndShowsFrames()
        Run(MakeFrames(AddressOf Rectangle),
            Sub(Form)
                ' The source picture is frame-sized, the output sits right of it at x = 640, and
                ' the client width is both pictures plus the control panel.
                Assert.Equal(New Size(640, 480), Find(Of PictureBox)(Form, "Pic_Src").Size)
                Assert.Equal(New Rectangle(640, 0, 640, 480), Find(Of PictureBox)(Form, "Pic_Out").Bounds)
                Assert.Equal(New Size(640 * 2 + Find(Of Panel)(Form, "Pnl_Control").Width, 480), Form.ClientSize)
                ' The centre lies inside the rectangle; (10, 10) lies in the white background.
                Assert.Equal(RectColour.ToArgb(), Pixel(Form, "Pic_Src", 320, 240))
                Assert.Equal(Color.White.ToArgb(), Pixel(Form, "Pic_Src", 10, 10))
            End Sub)
    End Sub

    <Fact>
    Public Sub NoCamera_ShowsTheMessage_ThenCloses()
        Dim Message As String = Nothing
        Dim Form As Frm_Main = Run(MakeFrames(Nothing),
            Sub(Main)
                ' The only other open form is the message box; its private msgbox_text field and
                ' single button are reached through reflection.
                Dim Box As Form = Application.OpenForms.Cast(Of Form)().Single(Function(F) F IsNot Main)
                Message = CStr(Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box))
                Box.Controls.OfType(Of Button)().Single().PerformClick()
            End Sub)
        Assert.Equal("映像を入力できません。", Message)
        ' Dismissing the box must leave the main form closed and disposed.
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub NoiseView_ShowsTheFrameSmoothed()
        Run(MakeFrames(AddressOf Rectangle),
            Sub(Form)
                ' The centre and far corner lie away from any edge, so smoothing leaves them
                ' unchanged.
                Assert.Equal(RectColour.ToArgb(), Pixel(Form, "Pic_Out", 320, 240))
                Assert.Equal(Color.White.ToArgb(), Pixel(Form, "Pic_Out", 10, 10))
                ' (250, 240) lies just inside the rectangle's left edge: smoothing blends it with white.
                Dim Edge As Color = Color.FromArgb(Pixel(Form, "Pic_Out", 250, 240))
                ' Strictly between the rectangle's green of 60 and white's 255, which proves some
                ' blending happened.
                Assert.InRange(CInt(Edge.G), 61, 254)
            End Sub)
    End Sub

    <Fact>
    Public Sub ChannelViews_BinariseTheirChannelAtTheThreshold()
        ' Builds a step that checks the current view's centre and corner, then selects NextView
        ' for the following tick.
        Dim Check As Func(Of String, Color, Action(Of Frm_Main)) =
            Function(NextView, Expected) Sub(Form)
                                             Assert.Equal(Expected.ToArgb(), Pixel(Form, "Pic_Out", 320, 240))
                                             Assert.Equal(Color.White.ToArgb(), Pixel(Form, "Pic_Out", 10, 10))
                                             If NextView IsNot Nothing Then Find(Of RadioButton)(Form, NextView).Checked = True
                                         End Sub
        ' Each check sees the view chosen one tick earlier. Red 220 > 130 gives white, green 60 <
        ' 130 gives black, and blue 200 > 130 gives white. At a threshold of 210, blue 200 falls
        ' below it and gives black.
        Run(MakeFrames(AddressOf Rectangle),
            Sub(Form) Find(Of RadioButton)(Form, "Opt_Red").Checked = True,
            Check("Opt_Green", Color.White),
            Check("Opt_Blue", Color.Black),
            Sub(Form)
                Assert.Equal(Color.White.ToArgb(), Pixel(Form, "Pic_Out", 320, 240))
                ' Raising the threshold above the blue value of 200 makes the next tick expect
                ' black.
                Find(Of NumericUpDown)(Form, "Nud_Binary").Value = 210
            End Sub,
            Check(Nothing, Color.Black))
    End Sub

    <Fact>
    Public Sub Detection_OutlinesTheRectangleInGreen_NotWhenSmallerThanTheMinimum()
        Run(MakeFrames(AddressOf Rectangle),
            Sub(Form)
                ' The rectangle's perimeter is 2·(140 + 90) = 460 pixels; the range accepts an
                ' outline a few pixels thick around it.
                Assert.InRange(GreenPixels(Form), 800, 2000)
                ' Not the frame's own border, which puts all four corners into the corner zones.
                Assert.NotEqual(Color.Lime.ToArgb(), Pixel(Form, "Pic_Src", 2, 240))
                ' 13000 is above the rectangle's area of 12600, so the next tick expects no
                ' outline.
                Find(Of NumericUpDown)(Form, "Nud_MinSize").Value = 13000
            End Sub,
            Sub(Form) Assert.Equal(0, GreenPixels(Form)))
    End Sub

    <Fact>
    Public Sub Detection_RejectsCornersOutsideTheMaximumAngleError()
        ' A parallelogram with corners of 59 and 121 degrees.
        Run(MakeFrames(Function(X, Y) Math.Abs(Y) < 45 AndAlso Math.Abs(X - 0.6 * Y) < 70),
            Sub(Form)
                ' Each corner differs from 90 degrees by about atan 0.6 ≈ 31 degrees, so nothing
                ' is outlined at the default setting.
                Assert.Equal(0, GreenPixels(Form))
                ' A limit of 35 degrees admits the 31-degree error, so the next tick expects an
                ' outline.
                Find(Of NumericUpDown)(Form, "Nud_MaxAngle").Value = 35
            End Sub,
            Sub(Form) Assert.True(GreenPixels(Form) > 500))
    End Sub

    <Fact>
    Public Sub StraightenedView_PutsTheRectangleLevelAtTheTopLeft_AndKeepsItWhenNoneIsFound()
        Run(MakeFrames(AddressOf Rectangle),
            Sub(Form) Find(Of RadioButton)(Form, "Opt_Rectangle").Checked = True,
            Sub(Form)
                ' Points just inside the corners of a level 140x90 rectangle placed at the origin.
                For Each P As Point In {New Point(3, 3), New Point(135, 3), New Point(3, 85), New Point(135, 85)}
                    Assert.Equal(RectColour.ToArgb(), Pixel(Form, "Pic_Out", P.X, P.Y))
                Next
                Assert.Equal(Color.Black.ToArgb(), Pixel(Form, "Pic_Out", 600, 400))
                ' With no rectangle large enough, the next tick checks that the last straightened
                ' image stays shown.
                Find(Of NumericUpDown)(Form, "Nud_MinSize").Value = 13000
            End Sub,
            Sub(Form)
                Assert.Equal(RectColour.ToArgb(), Pixel(Form, "Pic_Out", 3, 3))
                Assert.Equal(Color.Black.ToArgb(), Pixel(Form, "Pic_Out", 600, 400))
            End Sub)
    End Sub

    <Theory>
    <InlineData("Esc")>
    <InlineData("Button")>
    <InlineData("DoubleClick")>
    <InlineData("Close")>
    Public Sub Stop_EndsTheLoop_ReleasesTheCapture_AndCloses(ByVal How As String)
        Dim Form As Frm_Main = Run(MakeFrames(AddressOf Rectangle),
            Sub(Main)
                Select Case How
                    Case "Esc"
                        ' The key as a control that has the focus receives it (WM_CHAR).
                        Dim Nud As NumericUpDown = Find(Of NumericUpDown)(Main, "Nud_Binary")
                        ' &H102 is WM_CHAR, and 27 is the Escape character code.
                        Dim Key As Message = Message.Create(Nud.Handle, &H102, New IntPtr(27), IntPtr.Zero)
                        ' ProcessKeyMessage lets the parent chain preview the key before the
                        ' control itself handles it.
                        GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Nud, {Key})
                    Case "Button"
                        Find(Of Button)(Main, "Btn_End").PerformClick()
                    Case "DoubleClick"
                        ' OnDoubleClick is protected, so it is invoked through reflection to raise
                        ' DoubleClick without a mouse.
                        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Find(Of PictureBox)(Main, "Pic_Out"), {EventArgs.Empty})
                    Case "Close"
                        Main.Close()
                End Select
            End Sub,
            Sub(Main) Assert.True(Main.IsDisposed))
        ' After any of the four ways of stopping, the form's private mCap field must be zero.
        Assert.Equal(IntPtr.Zero, CType(GetType(Frm_Main).GetField("mCap", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), IntPtr))
    End Sub

End Class
