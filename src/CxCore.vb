Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' The calls of OpenCV's core_c.h that the program uses, through the C API of the "cxcore"
''' library (mapped to the installed OpenCV by the program's config file), and the CV_RGB macro.
''' </summary>
Public Class CxCore
#Region "core_c.h"

    ' CVAPI(IplImage*)  cvCreateImage( CvSize size, int depth, int channels );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvCreateImage(ByVal size As CxTypes.CvSize, ByVal depth As Integer, ByVal channels As Integer) As IntPtr
    End Function

    ' CVAPI(void)  cvReleaseImage( IplImage** image );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvReleaseImage(ByRef image As IntPtr)
    End Sub

    ' CVAPI(void)  cvCopy( const CvArr* src, CvArr* dst, const CvArr* mask CV_DEFAULT(NULL) );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvCopy(ByVal src As IntPtr, ByVal dst As IntPtr, ByVal mask As IntPtr)
    End Sub

    ' CVAPI(void)  cvSetImageCOI( IplImage* image, int coi );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvSetImageCOI(ByVal image As IntPtr, ByVal coi As Integer)
    End Sub

    ' CVAPI(CvMemStorage*)  cvCreateMemStorage( int block_size CV_DEFAULT(0));
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvCreateMemStorage(ByVal block_size As Integer) As IntPtr
    End Function

    ' CVAPI(void)  cvReleaseMemStorage( CvMemStorage** storage );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvReleaseMemStorage(ByRef storage As IntPtr)
    End Sub

    ' CVAPI(schar*)  cvGetSeqElem( const CvSeq* seq, int index );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvGetSeqElem(ByVal seq As IntPtr, ByVal index As Integer) As IntPtr
    End Function

    ' CVAPI(CvMat*)  cvCreateMat( int rows, int cols, int type );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvCreateMat(ByVal rows As Integer, ByVal cols As Integer, ByVal type As Integer) As IntPtr
    End Function

    ' CVAPI(void)  cvReleaseMat( CvMat** mat );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvReleaseMat(ByRef mat As IntPtr)
    End Sub

    ' CVAPI(void)  cvPolyLine( CvArr* img, CvPoint** pts, const int* npts, int contours,
    '                          int is_closed, CvScalar color, int thickness CV_DEFAULT(1),
    '                          int line_type CV_DEFAULT(8), int shift CV_DEFAULT(0) );
    ' The points of the one polyline are pinned and handed over as the only entry of pts.
    Public Shared Sub cvPolyLine(ByVal img As IntPtr, ByVal pts() As CxTypes.CvPoint, ByRef npts As Integer, ByVal contours As Integer, ByVal is_closed As Integer, ByVal color As CxTypes.CvScalar, ByVal thickness As Integer, ByVal line_type As Integer, ByVal shift As Integer)
        Dim Handle As GCHandle = GCHandle.Alloc(pts, GCHandleType.Pinned)
        Try
            cvPolyLine(img, New IntPtr() {Handle.AddrOfPinnedObject()}, npts, contours, is_closed, color, thickness, line_type, shift)
        Finally
            Handle.Free()
        End Try
    End Sub

    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Sub cvPolyLine(ByVal img As IntPtr, ByVal pts() As IntPtr, ByRef npts As Integer, ByVal contours As Integer, ByVal is_closed As Integer, ByVal color As CxTypes.CvScalar, ByVal thickness As Integer, ByVal line_type As Integer, ByVal shift As Integer)
    End Sub

    ' #define CV_RGB( r, g, b )  cvScalar( (b), (g), (r), 0 )
    Public Shared Function CV_RGB(ByVal r As Double, ByVal g As Double, ByVal b As Double) As CxTypes.CvScalar
        Return New CxTypes.CvScalar(b, g, r, 0)
    End Function

#End Region
End Class
