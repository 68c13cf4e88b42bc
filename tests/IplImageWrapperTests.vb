Imports System.Runtime.InteropServices

Public Class IplImageWrapperTests

    ' Writes each row at the start of its image row (widthStep bytes apart), then drops the caches.
    Private Shared Sub SetRows(ByVal Img As OpenCVUtility.IplImageWrapper, ByVal ParamArray Rows()() As Byte)
        For Y As Integer = 0 To Rows.Length - 1
            Marshal.Copy(Rows(Y), 0, Img.Data.imageData + Y * Img.Data.widthStep, Rows(Y).Length)
        Next
        Img.Update()
    End Sub

    <Fact>
    Public Sub Bitmap_ShowsColourAndGreyImages_FlippedWhenOriginIsBottomLeft()
        Dim Colour As New OpenCVUtility.IplImageWrapper(2, 2, 3)
        SetRows(Colour, New Byte() {255, 0, 0, 0, 255, 0}, New Byte() {0, 0, 255, 10, 20, 30})
        Dim Bmp As Bitmap = Colour.Bitmap
        Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), Bmp.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.FromArgb(0, 255, 0).ToArgb(), Bmp.GetPixel(1, 0).ToArgb())
        Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), Bmp.GetPixel(0, 1).ToArgb())
        Assert.Equal(Color.FromArgb(30, 20, 10).ToArgb(), Bmp.GetPixel(1, 1).ToArgb())

        ' A grey image made from a template takes its size and bottom-left origin.
        Colour.Origin = CxTypes.IPL_ORIGIN_BL
        Dim Grey As New OpenCVUtility.IplImageWrapper(Colour, 1)
        SetRows(Grey, New Byte() {10, 20}, New Byte() {200, 250})
        Bmp = Grey.Bitmap
        Assert.Equal(New Size(2, 2), Bmp.Size)
        Assert.Equal(Color.FromArgb(200, 200, 200).ToArgb(), Bmp.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.FromArgb(20, 20, 20).ToArgb(), Bmp.GetPixel(1, 1).ToArgb())
        ' Releasing the image also frees the bitmap made from it.
        Grey.Release()
        Assert.Throws(Of ArgumentException)(Function() Bmp.Width)
        Colour.Release()
    End Sub

    <Fact>
    Public Sub Bitmap_RefusesOtherChannelCounts()
        Dim Img As New OpenCVUtility.IplImageWrapper(2, 2, 2)
        Dim Ex As Exception = Assert.Throws(Of Exception)(Function() Img.Bitmap)
        Assert.Equal("チャンネル数は 1 又は 3 のみ対応しています。", Ex.Message)
        Img.Release()
    End Sub

End Class
