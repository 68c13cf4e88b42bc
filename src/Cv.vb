Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' The calls and values of OpenCV's imgproc_c.h and types_c.h (imgproc) that the program uses,
''' through the C API of the "cv" library (mapped to the installed OpenCV by the program's config
''' file), and the cvContourPerimeter macro.
''' </summary>
Public Class Cv
#Region "imgproc/types_c.h"

    ' CV_THRESH_BINARY      =0,  /* value = value > threshold ? max_value : 0       */
    Public Shared ReadOnly CV_THRESH_BINARY As Integer = 0
    ' CV_GRAY2RGB    =8,
    Public Shared ReadOnly CV_GRAY2RGB As Integer = 8
    ' CV_POLY_APPROX_DP = 0
    Public Shared ReadOnly CV_POLY_APPROX_DP As Integer = 0
    ' CV_INTER_LINEAR    =1,
    Public Shared ReadOnly CV_INTER_LINEAR As Integer = 1
    ' CV_WARP_FILL_OUTLIERS =8,
    Public Shared ReadOnly CV_WARP_FILL_OUTLIERS As Integer = 8

#End Region
#Region "imgproc_c.h"

    ' CVAPI(void)  cvPyrDown( const CvArr* src, CvArr* dst, int filter CV_DEFAULT(CV_GAUSSIAN_5x5) );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvPyrDown(ByVal src As IntPtr, ByVal dst As IntPtr, ByVal filter As CvTypes.CvFilter)
    End Sub

    ' CVAPI(void)  cvPyrUp( const CvArr* src, CvArr* dst, int filter CV_DEFAULT(CV_GAUSSIAN_5x5) );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvPyrUp(ByVal src As IntPtr, ByVal dst As IntPtr, ByVal filter As CvTypes.CvFilter)
    End Sub

    ' CVAPI(double)  cvThreshold( const CvArr*  src, CvArr*  dst, double  threshold,
    '                             double  max_value, int threshold_type );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvThreshold(ByVal src As IntPtr, ByVal dst As IntPtr, ByVal threshold As Double, ByVal max_value As Double, ByVal threshold_type As Integer) As Double
    End Function

    ' CVAPI(void)  cvCvtColor( const CvArr* src, CvArr* dst, int code );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvCvtColor(ByVal src As IntPtr, ByVal dst As IntPtr, ByVal code As Integer)
    End Sub

    ' CVAPI(int)  cvFindContours( CvArr* image, CvMemStorage* storage, CvSeq** first_contour,
    '                             int header_size CV_DEFAULT(sizeof(CvContour)),
    '                             int mode CV_DEFAULT(CV_RETR_LIST),
    '                             int method CV_DEFAULT(CV_CHAIN_APPROX_SIMPLE),
    '                             CvPoint offset CV_DEFAULT(cvPoint(0,0)));
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvFindContours(ByVal image As IntPtr, ByVal storage As IntPtr, ByRef first_contour As IntPtr, ByVal header_size As Integer, ByVal mode As Integer, ByVal method As Integer, ByVal offset As CxTypes.CvPoint) As Integer
    End Function

    ' CVAPI(CvSeq*)  cvApproxPoly( const void* src_seq, int header_size, CvMemStorage* storage,
    '                              int method, double eps, int recursive CV_DEFAULT(0));
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvApproxPoly(ByVal src_seq As IntPtr, ByVal header_size As Integer, ByVal storage As IntPtr, ByVal method As Integer, ByVal eps As Double, ByVal recursive As Integer) As IntPtr
    End Function

    ' CVAPI(double)  cvArcLength( const void* curve, CvSlice slice CV_DEFAULT(CV_WHOLE_SEQ),
    '                             int is_closed CV_DEFAULT(-1));
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function cvArcLength(ByVal curve As IntPtr, ByVal slice As CxTypes.CvSlice, ByVal is_closed As Integer) As Double
    End Function

    ' CV_INLINE double cvContourPerimeter( const void* contour )
    ' { return cvArcLength( contour, CV_WHOLE_SEQ, 1 ); }
    Public Shared Function cvContourPerimeter(ByVal contour As IntPtr) As Double
        Return cvArcLength(contour, CxTypes.CV_WHOLE_SEQ, 1)
    End Function

    ' CVAPI(double)  cvContourArea( const CvArr* contour, CvSlice slice CV_DEFAULT(CV_WHOLE_SEQ),
    '                               int oriented CV_DEFAULT(0));
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvContourArea(ByVal contour As IntPtr, ByVal slice As CxTypes.CvSlice, Optional ByVal oriented As Integer = 0) As Double
    End Function

    ' CVAPI(int)  cvCheckContourConvexity( const CvArr* contour );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvCheckContourConvexity(ByVal contour As IntPtr) As Integer
    End Function

    ' CVAPI(CvMat*)  cv2DRotationMatrix( CvPoint2D32f center, double angle,
    '                                    double scale, CvMat* map_matrix );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cv2DRotationMatrix(ByVal center As CxTypes.CvPoint2D32f, ByVal angle As Double, ByVal scale As Double, ByVal map_matrix As IntPtr) As IntPtr
    End Function

    ' CVAPI(void)  cvWarpAffine( const CvArr* src, CvArr* dst, const CvMat* map_matrix,
    '                            int flags CV_DEFAULT(CV_INTER_LINEAR+CV_WARP_FILL_OUTLIERS),
    '                            CvScalar fillval CV_DEFAULT(cvScalarAll(0)) );
    <DllImport("cv", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvWarpAffine(ByVal src As IntPtr, ByVal dst As IntPtr, ByVal map_matrix As IntPtr, ByVal flags As Integer, ByVal fillval As CxTypes.CvScalar)
    End Sub

#End Region
End Class
