' Wraps a native OpenCV IplImage pointer, lazily reading its header into a managed IplImage
' structure and building a GDI+ Bitmap copy of its pixels only when asked. Every assignment to
' Ptr, whether from a constructor, Create or the caller, runs Update, which marks both cached
' views stale so the next Data or Bitmap read rebuilds them. Writing Origin edits the cached
' header and writes it back to native memory. Release frees the native image and the cached
' bitmap, and a generic helper marshals any pointer into a structure.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Public Module OpenCVUtility
    ' ポインタの内容をコピー
    Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal hpvDest As IntPtr, ByVal hpvSource As IntPtr, ByVal Count As Integer)

    ' IplImage構造体をラップするクラス
    Public Class IplImageWrapper
        ' ポインタ
        Private mImagePtr As IntPtr

        ' IplImage 構造体
        Private mIplImage As CxTypes.IplImage
        ''' <summary>
        ''' True once mIplImage holds the header read from mImagePtr; Update clears it so the header
        ''' is read again.
        ''' </summary>
        Private mIplImageCreated As Boolean = False

        ' Bitmap オブジェクト
        Private mBitmap As Bitmap
        ''' <summary>
        ''' True once mBitmap holds the current pixels; cleared by Update, so the Bitmap getter
        ''' rebuilds only after the pointer changes or Update is called.
        ''' </summary>
        Private mBitmapCreated As Boolean = False

        ' ****************************************************************
        ' コンストラクタ
        ' ****************************************************************
        Sub New()
        End Sub
        ' ****** ポインタから作成
        Sub New(ByVal ImagePtr As IntPtr)
            Ptr = ImagePtr
        End Sub
        ' ****** テンプレートから作成（サイズ、ビット深度が同じ）
        Sub New(ByVal Template As IplImageWrapper)
            Create(Template)
        End Sub
        ' ****** テンプレートから作成（サイズが同じ、チャンネル数を指定）
        Sub New(ByVal Template As IplImageWrapper, ByVal Channels As Integer)
            Create(Template, Channels)
        End Sub
        ' ****** サイズ、チャンネル数を指定
        Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal Channels As Integer)
            Create(Width, Height, Channels)
        End Sub

        ' ****************************************************************
        ' プロパティ
        ' ****************************************************************
        ' ポインタ
        Public Property Ptr() As IntPtr
            Get
                Return mImagePtr
            End Get
            Set(ByVal Value As IntPtr)
                mImagePtr = Value
                ' Only the caches are reset here; nothing is read from the new pointer until Data
                ' or Bitmap is used.
                Update()    ' 更新
            End Set
        End Property
        ' IplImage構造体
        Public ReadOnly Property Data() As CxTypes.IplImage
            Get
                ' Returns the cached copy, so after native code changes the image's header, Update
                ' must be called before this shows the change.
                ConvertIplImage()    ' IplImage構造体に変換
                Return mIplImage
            End Get
        End Property

        ' サイズ（ CvSize 構造体）
        Public ReadOnly Property CvSize() As CxTypes.CvSize
            Get
                Return New CxTypes.CvSize(Data.width, Data.height)
            End Get
        End Property

        ' サイズ（ System.Drawing.Size 構造体）
        Public ReadOnly Property Size() As Drawing.Size
            Get
                Return New Drawing.Size(Data.width, Data.height)
            End Get
        End Property

        ' 起点
        Public Property Origin() As Integer
            Get
                Return Data.origin
            End Get
            Set(ByVal Value As Integer)
                ConvertIplImage()
                ' The setter changes the cached copy first, then the whole header is written back
                ' so the native image and the cache agree.
                mIplImage.origin = Value
                UpdateIplImage()
            End Set
        End Property

        ' 画像を表す Bitmap オブジェクト
        Public ReadOnly Property Bitmap() As Bitmap
            Get
                CreateBitmap()      ' Bitmapオブジェクトの設定
                Return mBitmap
            End Get
        End Property

        ' ****************************************************************
        ' 更新
        ' ****************************************************************
        Public Sub Update()
            mIplImageCreated = False
            mBitmapCreated = False
        End Sub

        ' ****************************************************************
        ' プライベート関数
        ' ****************************************************************
        ' ポインタをIplImage構造体に変換
        Private Sub ConvertIplImage()
            If mIplImageCreated = False Then
                ' Only the header is copied; the pixels stay in native memory at imageData.
                mIplImage = Marshal.PtrToStructure(mImagePtr, GetType(CxTypes.IplImage))
                mIplImageCreated = True
            End If
        End Sub
        ' IplImage構造体をポインタに反映
        Private Sub UpdateIplImage()
            Marshal.StructureToPtr(mIplImage, mImagePtr, True)
        End Sub

        ' Bitmapオブジェクトの設定
        Private Sub CreateBitmap()
            If mBitmapCreated Then
                Return
            End If      ' 必要なし

            ' ビット深度をチェック
            If Data.depth <> OpenCVDemo2.CxTypes.IPL_DEPTH_8U Then
                Throw New Exception("ビット深度は IPL_DEPTH_8U のみ対応しています。")
            End If

            ' PixelFormat の設定
            Dim PixFmt As PixelFormat
            ' One channel becomes an 8-bit indexed bitmap and three channels a 24-bit bitmap,
            ' whose in-memory byte order is BGR.
            Select Case Data.nChannels
                Case 1
                    PixFmt = PixelFormat.Format8bppIndexed
                Case 3
                    PixFmt = PixelFormat.Format24bppRgb
                Case Else
                    Throw New Exception("チャンネル数は 1 又は 3 のみ対応しています。")
            End Select

            ' Bitmapオブジェクトの設定
            ConvertIplImage()    ' Bitmapオブジェクトを使用する場合は，ConvertIplImage関数の後に使用する
            If mBitmap IsNot Nothing Then
                ' 保存ずみのビットマップの大きさが違う場合は, 開放する
                If mBitmap.Size <> Size OrElse mBitmap.PixelFormat <> PixFmt Then
                    mBitmap.Dispose()
                    mBitmap = Nothing
                End If
            End If

            ' ビットマップが保存されていないとき
            If mBitmap Is Nothing Then
                ' ビットマップを新規作成
                mBitmap = New Bitmap(Size.Width, Size.Height, PixFmt)

                ' インデックスイメージの場合は, グレースケールのパレットを設定
                If PixFmt = PixelFormat.Format8bppIndexed Then
                    ' The Palette property returns a copy, so the edited grayscale palette must be
                    ' assigned back to take effect.
                    Dim Palette As ColorPalette = mBitmap.Palette
                    For I As Integer = 0 To 255
                        Palette.Entries(I) = Color.FromArgb(I, I, I)
                    Next
                    mBitmap.Palette = Palette
                End If
            End If

            ' Bitmapオブジェクトにイメージデータをコピー
            Dim Rectangle As Rectangle = New Rectangle(0, 0, Size.Width, Size.Height)
            Dim BmpData As BitmapData = mBitmap.LockBits(Rectangle, ImageLockMode.WriteOnly, mBitmap.PixelFormat)

            ' Stride は 4 の倍数となるため, データサイズが画像サイズと異なる場合がある.
            If BmpData.Stride * BmpData.Height = Data.imageSize Then
                CopyMemory(BmpData.Scan0, Data.imageData, Data.imageSize)
            End If

            mBitmap.UnlockBits(BmpData)

            ' 起点が異なっていたら, 起点を調整する
            If Origin = CxTypes.IPL_ORIGIN_BL Then
                mBitmap.RotateFlip(RotateFlipType.RotateNoneFlipY)
            End If
            ' Set only at the end, so a thrown exception leaves the cache marked stale.
            mBitmapCreated = True
        End Sub

        ' ****************************************************************
        ' 生成関数
        ' ****************************************************************
        ' ****** 指定されたサイズ、チャンネル数のイメージ生成
        Public Sub Create(ByVal ImgSize As CxTypes.CvSize, ByVal Channels As Integer)
            ' イメージを生成
            Ptr = CxCore.cvCreateImage(ImgSize, CxTypes.IPL_DEPTH_8U, Channels)
        End Sub
        ' ****** 指定されたサイズ、チャンネル数のイメージ生成
        Public Sub Create(ByVal Width As Integer, ByVal Height As Integer, ByVal Channels As Integer)
            Create(New CxTypes.CvSize(Width, Height), Channels)
        End Sub
        ' ****** 指定されたサイズ、チャンネル数のイメージ生成
        Public Sub Create(ByVal ImgSize As Drawing.Size, ByVal Channels As Integer)
            Ptr = CxCore.cvCreateImage(New CxTypes.CvSize(ImgSize.Width, ImgSize.Height), CxTypes.IPL_DEPTH_8U, Channels)
        End Sub
        ' ****** 指定されたイメージと同じサイズ、チャンネル数にする
        Public Sub Create(ByVal Template As IplImageWrapper)
            ' Takes both the size and the channel count from the template.
            Create(Template, Template.Data.nChannels)
        End Sub
        ' ****** 指定されたイメージと同じサイズ、起点を同じにする
        Public Sub Create(ByVal Template As IplImageWrapper, ByVal Channels As Integer)
            Ptr = CxCore.cvCreateImage(Template.CvSize, CxTypes.IPL_DEPTH_8U, Channels)
            ' Runs after Ptr is set, so the origin is written into the new image's header.
            Origin = Template.Origin
        End Sub

        ' ****************************************************************
        ' 各種関数
        ' ****************************************************************
        ' イメージを開放
        Public Sub Release()
            ' The native image goes first, then the bitmap built from it, and Update marks both
            ' caches stale.
            CxCore.cvReleaseImage(mImagePtr)
            ' 保存ずみのビットマップも開放し, 保存ずみの構造体を無効にする
            If mBitmap IsNot Nothing Then
                mBitmap.Dispose()
                mBitmap = Nothing
            End If
            Update()
        End Sub
    End Class

    ' ポインタから構造体へ変換
    Public Function PtrToStructure(Of DataType)(ByVal Ptr As IntPtr) As DataType
        ' Returns a managed copy of the structure at Ptr, typed to DataType.
        Return CType(Marshal.PtrToStructure(Ptr, GetType(DataType)), DataType)
    End Function
End Module
