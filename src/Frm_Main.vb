' Shows live camera frames beside a processed view and outlines the largest convex four-cornered
' shape found in them. Frm_Main_Shown runs everything in order inside one handler: Setup opens the
' camera and sizes both picture boxes from a first frame, MainLoop grabs, processes and paints
' frames until mIsRunning is cleared, and Destory frees the capture before Close.
' CreateOutputImage smooths each frame, thresholds each color channel and asks FindRectangle for
' the best quadrilateral, optionally passing it through CheckRectangle and PickupImage. The key,
' button, double-click and closing handlers only clear mIsRunning, and they run during
' Application.DoEvents inside the loop.
Option Strict On
Option Explicit On

#Region "Imports宣言"
'Marshal利用のため必要
Imports System.Runtime.InteropServices
#End Region

''' <summary>
''' プログラムのエントリポイントを定義します。
''' </summary>
Public Class Frm_Main

    'カメラキャプチャのオブジェクト
    Private mCap As IntPtr

    '実行中フラグ
    Private mIsRunning As Boolean


    ''' <summary>エントリポイント、メインループを呼びます。</summary>
    ''' <remarks></remarks>
    Private Sub Frm_Main_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'コンソール出力をトレースリスナーに登録する
        '（Debug.WriteLineの出力がコンソールに出力されるようになる）
        Trace.Listeners.Add(New TextWriterTraceListener(Console.Out))

        '【初期処理】セットアップ
        Setup()

        '初期処理が完了してからウィンドウを表示する
        Show()
        ' This handler has not returned yet, so the window is painted here; no messages are pumped
        ' until the loop reaches DoEvents.
        Refresh()

        'メインループ開始
        MainLoop()

        '【後処理】メモリの開放等
        Destory()

        'ウィンドウを閉じることでアプリケーションが終了する
        Close()
    End Sub

    ''' <summary>フォームが閉じる前に処理を中止します。</summary>
    ''' <remarks></remarks>
    Private Sub Frm_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'メインループが実行中なら中断する
        If mIsRunning Then
            ' Frm_Main_Shown is still inside MainLoop at this point, so the close is cancelled and
            ' only the flag is cleared. When the loop ends, it runs Destory and calls Close again,
            ' and that second close finds the flag False and goes through.
            mIsRunning = False
            'ウィンドウを閉じる動作をキャンセルする
            'この後でメインループが中断して処理が完了した状態でカンセル不可能なタイミングで
            'もう一度FormClosingイベントを受け取れるため
            e.Cancel = True
        End If
    End Sub

    ''' <summary>escapeでメインループを中断します。</summary>
    ''' <remarks></remarks>
    Private Sub Frm_Main_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' The loop reads the flag only at the top of each pass, so the frame being processed is
        ' still finished and painted before MainLoop returns.
        If e.KeyChar = ChrW(Keys.Escape) Then
            mIsRunning = False
        End If
    End Sub
    ''' <summary>ボタン終了がクリックされるたびにメインループを中断します。</summary>
    ''' <remarks></remarks>
    Private Sub Btn_End_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_End.Click
        mIsRunning = False
    End Sub

    ''' <summary>画像がダブルクリックされるたびにメインループを中断します。</summary>
    ''' <remarks></remarks>
    Private Sub Pic_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Out.DoubleClick, Pic_Src.DoubleClick
        ' Both picture boxes share this handler, so a double-click on either view stops the loop.
        mIsRunning = False
    End Sub


    ''' <summary>初期化処理を行います。</summary>
    ''' <remarks></remarks>
    Private Sub Setup()
        'カメラ映像のキャプチャを設定します。
        mCap = HighGUI.cvCreateCameraCapture(0)
        ' On failure the picture boxes get no Image, so MainLoop must not reach
        ' Graphics.FromImage; its own zero check keeps it from doing so.
        If mCap = IntPtr.Zero Then
            MsgBox("映像を入力できません。")
            Exit Sub
        End If

        'キャプチャした映像を元にPictureBoxのサイズなど表示部分初期設定
        Dim Img As New OpenCVUtility.IplImageWrapper(HighGUI.cvQueryFrame(mCap))
        ' One frame is read only to learn the capture size; every later frame is drawn into
        ' bitmaps of this size.
        With Img.CvSize
            'PictureBoxサイズの設定
            Pic_Src.Size = New Size(.width, .height)
            Pic_Src.Image = New Bitmap(.width, .height)

            Pic_Out.Size = New Size(.width, .height)
            Pic_Out.Image = New Bitmap(.width, .height)

            ' Pic_Out sits directly right of Pic_Src, aligned with its top edge.
            Pic_Out.Location = New Point(Pic_Src.Width, Pic_Src.Top)

            ' The two views sit side by side next to the control panel, so a 640x480 capture gives
            ' a client area 1280 plus the panel width wide and 480 high.
            ClientSize = New Size(.width * 2 + Pnl_Control.Width, .height)
        End With
    End Sub

    ''' <summary>終了処理を行います。</summary>
    ''' <remarks></remarks>
    Private Sub Destory()
        'キャプチャデバイスを破棄します。
        If mCap <> IntPtr.Zero Then
            HighGUI.cvReleaseCapture(mCap)
        End If
    End Sub

    ''' <summary>メインループ。中断されるまで繰り返されます。</summary>
    ''' <remarks></remarks>
    Public Sub MainLoop()
        ' MainLoop is Public and DoEvents runs other handlers while it loops, so this guard keeps
        ' a second call from starting a nested loop.
        If mIsRunning Then Exit Sub
        ' Setup leaves mCap zero when no camera opened, so the loop is skipped and Frm_Main_Shown
        ' goes straight on to Close.
        If mCap = IntPtr.Zero Then Exit Sub

        '描画するグラフィックスオブジェクトをPictureBoxから取得する
        Dim grSrc As Graphics = Graphics.FromImage(Pic_Src.Image)
        ' Drawing into these Graphics changes the bitmaps the PictureBoxes already display, so a
        ' Refresh is enough to show each new frame.
        Dim grOut As Graphics = Graphics.FromImage(Pic_Out.Image)

        'キャプチャ画像用
        Dim Img As New OpenCVUtility.IplImageWrapper(HighGUI.cvQueryFrame(mCap))
        '2値化用出力画像
        Dim ImgOut As New OpenCVUtility.IplImageWrapper(Img)

        ' The flag is set just before the loop, so a stop request that arrived before this point
        ' is overwritten.
        mIsRunning = True
        Do While mIsRunning
            'フレームを取得してキャプチャイメージに設定
            Img.Ptr = HighGUI.cvQueryFrame(mCap)

            ' Besides filling ImgOut, this draws the detected outline onto Img, so the outline
            ' shows in Pic_Src as well.
            CreateOutputImage(Img, ImgOut)

            grSrc.DrawImage(Img.Bitmap, New Point(0, 0))
            Pic_Src.Refresh()

            grOut.DrawImage(ImgOut.Bitmap, New Point(0, 0))
            Pic_Out.Refresh()

            ' This is the only place queued UI events run while Frm_Main_Shown is blocked in the
            ' loop. Without it the flag handlers never fire and the window stops repainting.
            Application.DoEvents()
        Loop

        ' Only ImgOut is released; Img wraps the frame returned by cvQueryFrame, which belongs to
        ' the capture.
        ImgOut.Release()

        'グラフィックスオブジェクトの破棄
        grSrc.Dispose()
        grOut.Dispose()
    End Sub

    ''' <summary>
    ''' Builds one processed frame into OutImg. ImgOut is reused across frames and each option only
    ''' overwrites it, so with no option selected it keeps the previous frame's content. The Static
    ''' radio-button array is created on the first call only; its order Blue, Green, Red matches
    ''' channels 1 to 3 of the BGR frames OpenCV captures.
    ''' </summary>
    Private Sub CreateOutputImage(ByVal SrcImg As OpenCVUtility.IplImageWrapper, ByVal OutImg As OpenCVUtility.IplImageWrapper)
        '処理用RGBチャンネルラジオボタン
        Static RadioButtonAry() As RadioButton = New RadioButton() {Opt_Blue, Opt_Green, Opt_Red}

        ' $$$$$$$$$$ 周囲ノイズ除去 $$$$$$$$$$
        'ノイズ除去後の画像
        Dim ImgNoise As New OpenCVUtility.IplImageWrapper(SrcImg)
        'ガウシアンフィルタ処理
        '縦横半分に縮小し、その後2倍に拡大。
        '他の方法もあるがこれでもガウシアンフィルタとして機能する
        'デモとして割り切っているためこのような方法としている。
        Dim ImgW As New OpenCVUtility.IplImageWrapper(SrcImg.Data.width \ 2, SrcImg.Data.height \ 2, 3)
        ' Halving and then doubling through the Gaussian pyramid blurs the frame: a 640x480 frame
        ' goes to 320x240 and back to 640x480.
        Cv.cvPyrDown(SrcImg.Ptr, ImgW.Ptr, CvTypes.CvFilter.CV_GAUSSIAN_5x5)
        Cv.cvPyrUp(ImgW.Ptr, ImgNoise.Ptr, CvTypes.CvFilter.CV_GAUSSIAN_5x5)
        ' A zero mask pointer makes cvCopy copy the whole image.
        If Opt_Noise.Checked Then CxCore.cvCopy(ImgNoise.Ptr, OutImg.Ptr, IntPtr.Zero)
        ImgW.Release()


        ' $$$$$$$$$$ 各チャンネルの処理 $$$$$$$$$$
        Dim ResultSize As Integer = 0
        ' A VB upper bound of 3 gives four elements, one per corner.
        Dim ResultPoint(3) As CxTypes.CvPoint, ResultPoint2(3) As CxTypes.CvPoint

        ' ImgTemp has the source size but a single channel, to take one color plane at a time.
        Dim ImgTemp As New OpenCVUtility.IplImageWrapper(SrcImg, 1)


        ' Count is used directly as the channel of interest, so with it set, cvCopy moves only
        ' that plane into the one-channel ImgTemp.
        For Count As Integer = 1 To 3
            'RGBチャンネルのデータを1チャンネルにコピー
            CxCore.cvSetImageCOI(ImgNoise.Ptr, Count)
            CxCore.cvCopy(ImgNoise.Ptr, ImgTemp.Ptr, IntPtr.Zero)
            '2値化処理
            Cv.cvThreshold(ImgTemp.Ptr, ImgTemp.Ptr, Nud_Binary.Value, 255, Cv.CV_THRESH_BINARY)
            '2値画像出力チェック
            If RadioButtonAry(Count - 1).Checked Then Cv.cvCvtColor(ImgTemp.Ptr, OutImg.Ptr, Cv.CV_GRAY2RGB)

            '四角を探す
            Dim FindSize As Integer = FindRectangle(ImgTemp, Nud_MinSize.Value, Nud_MaxAngle.Value, ResultPoint2)

            ' Keeps the largest rectangle over all three channels; a channel that finds none
            ' returns 0 and never wins. E.g. blue 0, green 5000, red 4200 keeps green's corners.
            If FindSize > ResultSize Then
                ResultSize = FindSize
                Array.Copy(ResultPoint2, ResultPoint, 4)
            End If
        Next

        OutImg.Update()

        ' $$$$$$$$$$ 後処理 $$$$$$$$$$
        CxCore.cvSetImageCOI(ImgNoise.Ptr, 0)
        ImgTemp.Release()
        ImgNoise.Release()

        ' $$$$$$$$$$ 検出した四角を出力画像に書き込む $$$$$$$$$$
        If ResultSize > 0 Then
            '頂点コピー
            If Opt_Rectangle.Checked Then
                ' A separate array is used so ResultPoint keeps the detected order for the outline
                ' drawn below.
                Dim ResultPoint3(3) As CxTypes.CvPoint
                CheckRectangle(ResultPoint, ResultPoint3)
                ' The warp overwrites OutImg completely, replacing any noise or binary view
                ' written earlier in this call.
                PickupImage(SrcImg, OutImg, ResultPoint3)
            End If

            ' The outline is drawn after the warp, so it appears on the source view only; the
            ' arguments are four points, one closed polygon, green, 2 pixels thick, 8-connected
            ' lines.
            Call CxCore.cvPolyLine(SrcImg.Ptr, ResultPoint, 4, 1, 1, CxCore.CV_RGB(0, 255, 0), 2, 8, 0)
        End If

    End Sub

    ''' <summary>四角を探す</summary>
    ''' <param name="SrcImg">検索対象</param>
    ''' <param name="MinSize">最小サイズ</param>
    ''' <param name="MaxAngle">最大角度誤差</param>
    ''' <param name="Points">見つかった四角</param>
    ''' <returns>見つかった四角の面積</returns>
    ''' <remarks>参考文献：イメージセンサ応用活用ブック 92ページ</remarks>
    Private Function FindRectangle(ByVal SrcImg As OpenCVUtility.IplImageWrapper, ByVal MinSize As Double, ByVal MaxAngle As Double, ByRef Points() As CxTypes.CvPoint) As Integer
        '検索タイプ
        Dim ContourType As Integer = CvTypes.CV_RETR_LIST
        '折れ線化手法
        Dim PolySegment As Integer = Cv.CV_POLY_APPROX_DP
        '折れ線化制度(周囲長に対する比)
        Const ApproxAccuracy As Double = 0.02

        Dim Size As CxTypes.CvSize = SrcImg.CvSize
        ' Block size 0 selects OpenCV's default; the contours and approximations all live in this
        ' storage and are freed together at the end.
        Dim Storage As IntPtr = CxCore.cvCreateMemStorage(0)
        Dim Contour As IntPtr = IntPtr.Zero
        ' cvFindContours alters the binary image it scans; ImgTemp is refilled from the next
        ' channel before it is used again.
        Dim ContourSize As Integer = Marshal.SizeOf(GetType(CxTypes.CvContour))
        '見つかった輪郭点の配列取り出し
        Cv.cvFindContours(SrcImg.Ptr, Storage, Contour, ContourSize, ContourType, CvTypes.CV_CHAIN_APPROX_SIMPLE, New CxTypes.CvPoint(0, 0))

        Dim Area As Double = 0
        Dim ResultSize As Double = 0


        ' Approximation tolerance is 2% of each contour's perimeter, so a contour 400 pixels
        ' around is simplified with an 8-pixel tolerance.
        Dim ApproxCurve As IntPtr, ContourData As CxTypes.CvSeq
        Dim CvApproxCurve As CxTypes.CvSeq
        ApproxCurve = IntPtr.Zero
        Dim Vertex(3) As CxTypes.CvPoint

        '全ての輪郭について繰り返す
        Do Until Contour = IntPtr.Zero
            '曲線を折れ線に近似
            ApproxCurve = Cv.cvApproxPoly(Contour, ContourSize, Storage, PolySegment, Cv.cvContourPerimeter(Contour) * ApproxAccuracy, 0)
            '構造体を取り出し
            CvApproxCurve = OpenCVUtility.PtrToStructure(Of CxTypes.CvSeq)(ApproxCurve)
            '頂点数が4なら
            If CvApproxCurve.total = 4 Then
                '面積を計算
                Area = Math.Abs(Cv.cvContourArea(Contour, CxTypes.CV_WHOLE_SEQ))

                '最小面積&&凸であるならば四角と仮定
                If Area > MinSize Then
                    ' A return of 1 means the four-point polygon is convex.
                    If Cv.cvCheckContourConvexity(ApproxCurve) = 1 Then
                        '頂点座標をVertexにコピー
                        Dim Count As Integer
                        For Count = 0 To 3
                            Vertex(Count) = OpenCVUtility.PtrToStructure(Of CxTypes.CvPoint)(CxCore.cvGetSeqElem(ApproxCurve, Count))
                        Next

                        ' The area compared is that of the raw contour, not of the four-point
                        ' approximation.
                        If IsValidRectangle(Vertex, Size, MaxAngle) Then
                            If ResultSize < Area Then
                                ResultSize = Area
                                ' Points is written only when a better rectangle is found; when
                                ' nothing qualifies, the return value is 0 and the caller ignores
                                ' Points.
                                Array.Copy(Vertex, Points, 4)
                            End If
                        End If
                    End If
                End If
            End If

            '次の計測点
            ContourData = OpenCVUtility.PtrToStructure(Of CxTypes.CvSeq)(Contour)
            ' CV_RETR_LIST puts every contour in one flat list, so following h_next alone visits
            ' them all.
            Contour = ContourData.h_next
        Loop

        CxCore.cvReleaseMemStorage(Storage)
        ' The area is rounded to an Integer for the caller's comparison.
        Return CInt(ResultSize)
    End Function

    ''' <summary>各辺の角度をチェック・誤差がMaxAngleの範囲内ならTrue</summary>
    ''' <param name="Vertex">頂点座標</param>
    ''' <param name="Size">画像サイズ</param>
    ''' <param name="MaxAngle">最大角度誤差</param>
    ''' <returns>各辺の角度が条件満たしているかを返す</returns>
    ''' <remarks></remarks>
    Private Function IsValidRectangle(ByRef Vertex() As CxTypes.CvPoint, ByVal Size As CxTypes.CvSize, ByVal MaxAngle As Double) As Boolean
        Dim i As Integer
        Dim Angle As Double
        Dim VertexInner As Integer = 0

        '頂点座標が画像端にあった場合弾く
        For i = 0 To 3
            ' The corner zones are the outer tenth at each side: for 640x480, Left 64, Right 576,
            ' Top 48, Bottom 432.
            Dim Left As Integer = Size.width \ 10
            Dim Right As Integer = (Size.width * 9) \ 10
            Dim Top As Integer = Size.height \ 10
            Dim Bottom As Integer = (Size.height * 9) \ 10

            With Vertex(i)
                If .x < Left And .y < Top Then
                    VertexInner += 1
                End If
                If Right < .x And .y < Top Then
                    VertexInner += 1
                End If
                If Right < .x And Bottom < .y Then
                    VertexInner += 1
                End If
                If .x < Left And Bottom < .y Then
                    VertexInner += 1
                End If
            End With
        Next

        ' One vertex inside a corner zone is tolerated; two or more reject the shape.
        If VertexInner > 1 Then
            Return False
        End If


        '各頂点の角度を度で調べる
        For i = 0 To 3
            ' The three-point GetAngle returns the angle at the middle point, so this checks the
            ' corner at Vertex(i+1). An 85-degree corner gives 5 and passes when MaxAngle is 10.
            Angle = Math.Abs((GetAngle(Vertex(i), Vertex((i + 1) Mod 4), Vertex((i + 2) Mod 4))) * 180 / Math.PI - 90)
            If Angle > MaxAngle Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>時計回りかつ左上の座標から抽出</summary>
    ''' <param name="Vertex0">頂点座標</param>
    ''' <param name="Vertex1">成形後の頂点座標</param>
    ''' <remarks></remarks>
    Private Sub CheckRectangle(ByRef Vertex0() As CxTypes.CvPoint, ByRef Vertex1() As CxTypes.CvPoint)
        '並べ替え用の一時配列
        Dim ResultPoint(3) As CxTypes.CvPoint
        Dim i As Integer, ResultIndex As Integer
        Dim Angle, SqrLength As Double

        '時計回りである事を保障する
        Dim P0X As Double = Vertex0(0).x - Vertex0(3).x
        Dim P0Y As Double = Vertex0(0).y - Vertex0(3).y
        Dim P1X As Double = Vertex0(1).x - Vertex0(0).x
        Dim P1Y As Double = Vertex0(1).y - Vertex0(0).y

        ' The cross product of edge 3→0 and edge 0→1 is positive when the points run clockwise on
        ' screen (y grows downward). Example: (0,0),(10,0),(10,10),(0,10) gives 0·0 − (−10)·10 =
        ' 100, so it is kept; otherwise the order is reversed around vertex 0.
        If P0X * P1Y - P0Y * P1X > 0 Then
            Array.Copy(Vertex0, Vertex1, 4)
        Else
            Vertex1(0) = Vertex0(0)
            Vertex1(1) = Vertex0(3)
            Vertex1(2) = Vertex0(2)
            Vertex1(3) = Vertex0(1)
        End If

        '傾き補正
        Angle = 10
        ' Angle starts at 10, above any |Atan2| (at most π), so the first edge always replaces it;
        ' the edge whose direction is closest to pointing right wins.
        ResultIndex = 0
        For i = 0 To 3
            ' Taking the absolute value drops the tilt direction, so Angle keeps only its size.
            Dim TempAngle As Double = Math.Abs(GetAngle(Vertex1(i), Vertex1((i + 1) Mod 4)))
            If TempAngle < Angle Then
                Angle = TempAngle
                ResultIndex = i
            End If
        Next
        ' Rotates the array so the chosen edge starts at index 0 without changing the clockwise
        ' order.
        If ResultIndex > 0 Then
            For i = 0 To 3
                ResultPoint(i) = Vertex1((ResultIndex + i) Mod 4)
            Next
            Array.Copy(ResultPoint, Vertex1, 4)
        End If

        '左上の座標からシーケンスをコピー
        SqrLength = Vertex1(0).x * Vertex1(0).x + Vertex1(0).y * Vertex1(0).y
        ' Each vertex is turned by −Angle about vertex 0, and the one nearest the image origin
        ' becomes vertex 0. For the square (10,10),(20,10),(20,20),(10,20), Angle is 0 and squared
        ' distances 200, 500, 800, 500 leave vertex 0 in place.
        ResultIndex = 0
        For i = 0 To 3
            Dim OldX As Double = Vertex1(i).x - Vertex1(0).x
            Dim OldY As Double = Vertex1(i).y - Vertex1(0).y
            Dim newX As Double = (OldX * Math.Cos(-Angle) - OldY * Math.Sin(-Angle)) + Vertex1(0).x
            Dim newY As Double = (OldY * Math.Cos(-Angle) + OldX * Math.Sin(-Angle)) + Vertex1(0).y
            Dim TempLength As Double = newX * newX + newY * newY
            If TempLength < SqrLength Then
                SqrLength = TempLength
                ResultIndex = i
            End If
        Next
        If ResultIndex > 0 Then
            For i = 0 To 3
                ResultPoint(i) = Vertex1((ResultIndex + i) Mod 4)
            Next
            Array.Copy(ResultPoint, Vertex1, 4)
        End If
    End Sub

    ''' <summary>Affine変換を用いて補正</summary>
    ''' <param name="SrcImg">検索対象</param>
    ''' <param name="OutImg">補正イメージ</param>
    ''' <param name="Vertex">頂点座標</param>
    ''' <remarks></remarks>
    Private Sub PickupImage(ByVal SrcImg As OpenCVUtility.IplImageWrapper, ByVal OutImg As OpenCVUtility.IplImageWrapper, ByRef Vertex() As CxTypes.CvPoint)
        '各辺の長さを導出し、対辺の短い方を幅・高さとする
        Dim W01 As Double = GetLength(Vertex(0), Vertex(1))
        Dim W23 As Double = GetLength(Vertex(2), Vertex(3))
        Dim W03 As Double = GetLength(Vertex(0), Vertex(3))
        Dim W12 As Double = GetLength(Vertex(1), Vertex(2))

        Dim Width As Integer = CInt(Math.Min(W01, W23))
        Dim Height As Integer = CInt(Math.Min(W03, W12))

        '回転角を求める
        Dim Angle As Double = GetAngle(Vertex(0), Vertex(1)) * 180 / Math.PI

        '理論上回転の起点は0,0であるが、関数側では原点を補正する処理がなされているため、
        'そこは逆補正する
        Dim CvPt As New CxTypes.CvPoint2D32f(Vertex(0).x, Vertex(0).y)
        ' A 2x3 single-precision matrix, the shape cvWarpAffine expects.
        Dim Mat As IntPtr = CxCore.cvCreateMat(2, 3, CxTypes.CV_32F)

        ' The matrix rotates, in degrees, by the direction of edge 0→1 about vertex 0 and leaves
        ' vertex 0 in place.
        Cv.cv2DRotationMatrix(CvPt, Angle, 1, Mat)
        ' Subtracting the center from the translation column moves vertex 0 to output pixel (0,0),
        ' so the rotated region starts at the top-left of OutImg.
        CxTypes.cvmSet(Mat, 0, 2, CxTypes.cvmGet(Mat, 0, 2) - CvPt.x)
        CxTypes.cvmSet(Mat, 1, 2, CxTypes.cvmGet(Mat, 1, 2) - CvPt.y)

        ' The output has OutImg's size; pixels that come from outside the source are filled with
        ' black.
        Cv.cvWarpAffine(SrcImg.Ptr, OutImg.Ptr, Mat, Cv.CV_INTER_LINEAR + Cv.CV_WARP_FILL_OUTLIERS, New CxTypes.CvScalar(0, 0, 0, 0))

        CxCore.cvReleaseMat(Mat)

    End Sub

    ''' <summary>3点をベクトルが成す角度を導出</summary>
    ''' <param name="p1">頂点座標1</param>
    ''' <param name="p2">頂点座標2</param>
    ''' <param name="p3">頂点座標3</param>
    ''' <returns>角度を返す(ラジアン)</returns>
    ''' <remarks></remarks>
    Private Function GetAngle(ByVal p1 As CxTypes.CvPoint, ByVal p2 As CxTypes.CvPoint, ByVal p3 As CxTypes.CvPoint) As Double
        'ベクトルを導出
        Dim v1x As Double = p1.x - p2.x
        ' Both vectors start at p2, so the result is the angle at p2, between 0 and π.
        Dim v1y As Double = p1.y - p2.y
        Dim v2x As Double = p3.x - p2.x
        Dim v2y As Double = p3.y - p2.y
        'ベクトル積とノルムの比からコサインを求める
        Dim Cosine As Double = v1x * v2x + v1y * v2y
        '腐っても0、ノルムが0であれば角度を0とする
        Dim Norm As Double = Math.Sqrt((v1x * v1x + v1y * v1y) * (v2x * v2x + v2y * v2y))
        '角度を算出
        If Norm = 0 Then
            ' Coincident points give a zero norm and an angle of 0; in IsValidRectangle that is a
            ' 90-degree error and fails the check.
            Return 0
        Else
            ' Example: p1 (0,10), p2 (0,0), p3 (10,0) gives a dot product of 0 and a result of
            ' π/2.
            Return Math.Acos(Cosine / Norm)
        End If
    End Function

    ''' <summary>2点をベクトルが成す角度を導出</summary>
    ''' <param name="p1">頂点座標1</param>
    ''' <param name="p2">頂点座標2</param>
    ''' <returns>角度を返す(ラジアン)</returns>
    ''' <remarks></remarks>
    Private Function GetAngle(ByVal p1 As CxTypes.CvPoint, ByVal p2 As CxTypes.CvPoint) As Double
        Dim vx As Double = p2.x - p1.x
        Dim vy As Double = p2.y - p1.y

        ' Atan2 returns −π to π in image coordinates, where y grows downward; (0,0) to (10,10)
        ' gives π/4.
        Return Math.Atan2(vy, vx)
    End Function

    ''' <summary>2点間の長さを求める</summary>
    ''' <param name="p1">座標1</param>
    ''' <param name="p2">座標2</param>
    ''' <returns>2点間の長さを返す</returns>
    ''' <remarks></remarks>
    Private Function GetLength(ByVal p1 As CxTypes.CvPoint, ByVal p2 As CxTypes.CvPoint) As Double
        'ベクトルを求める
        Dim vx As Double = p2.x - p1.x
        Dim vy As Double = p2.y - p1.y

        ' Straight-line distance: (0,0) to (3,4) gives 5.
        Return Math.Sqrt(vx * vx + vy * vy)
    End Function

End Class

#Region "クラス変更履歴"

'履歴    : 2009/10/11 メインエントリーフォームに移行
'          2008/05/02 ノイズ除去処理を行って出来る限り他の物体の影響を排除しやすくする。
'          2008/05/01 この日よりver0.6とし、大幅な再設計に入る
'          2008/04/30 角度補正機能追加
'          2008/04/18 フォームとプロジェクト名称を変更
'          ' ver0.7 矩形当てはめ・後に回転・平行移動を行う
'          2008/04/16 シーケンスを参照渡しとしてコードの短縮を図る
'          2008/04/15 正常に値を返してくれるようになってばぐっていたルーチンを削除
'          ' ver0.6 不正確な輪郭に対する耐性を付けた
'          2008/04/14 検出した輪郭を単純な四角とは仮定しないルーチンを組む
'          ' ver0.5 コードを体系立てるリファクタリング直後
'          ' ver0.4 シーケンサ数を指定する直前
'          ' ver0.3 画像処理で四角を検出する物
'          コメント：OpenCVを用いた画像処理デモ用フォーム
#End Region
