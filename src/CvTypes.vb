Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' Each value mirrors the native header #define shown above it and goes to native calls as a plain
''' Integer, so it must match the native number exactly. These are Shared ReadOnly fields, not
''' Const, so they cannot be used in Select Case labels or attribute arguments. The nested
''' CvDistanceFunction delegate is Cdecl to match CV_CDECL, and ByRef Single passes a pointer to the
''' first float. Keep any instance handed to native code referenced while it may still be called, or
''' the garbage collector can collect it.
''' </summary>
Public Class CvTypes
#Region "imgproc.hpp"

    ' #define CV_RETR_EXTERNAL 0
    Public Shared ReadOnly CV_RETR_EXTERNAL As Integer = 0
    ' #define CV_RETR_LIST     1
    Public Shared ReadOnly CV_RETR_LIST As Integer = 1
    ' #define CV_RETR_CCOMP    2
    Public Shared ReadOnly CV_RETR_CCOMP As Integer = 2
    ' #define CV_RETR_TREE     3
    Public Shared ReadOnly CV_RETR_TREE As Integer = 3


    ' #define CV_CHAIN_CODE                0
    Public Shared ReadOnly CV_CHAIN_CODE As Integer = 0
    ' #define CV_CHAIN_APPROX_NONE         1
    Public Shared ReadOnly CV_CHAIN_APPROX_NONE As Integer = 1
    ' #define CV_CHAIN_APPROX_SIMPLE       2
    Public Shared ReadOnly CV_CHAIN_APPROX_SIMPLE As Integer = 2
    ' #define CV_CHAIN_APPROX_TC89_L1      3
    Public Shared ReadOnly CV_CHAIN_APPROX_TC89_L1 As Integer = 3
    ' #define CV_CHAIN_APPROX_TC89_KCOS    4
    Public Shared ReadOnly CV_CHAIN_APPROX_TC89_KCOS As Integer = 4
    ' #define CV_LINK_RUNS                 5
    Public Shared ReadOnly CV_LINK_RUNS As Integer = 5


    ' #define CV_SUBDIV2D_VIRTUAL_POINT_FLAG (1 << 30)
    Public Shared ReadOnly CV_SUBDIV2D_VIRTUAL_POINT_FLAG As Integer = 1 << 30


    ''' <summary>
    ''' Only the one filter code is defined. The enum defaults to Integer, so it marshals as a
    ''' native int, and 7 must match the native value.
    ''' </summary>
    Public Enum CvFilter
        'linear filters
        CV_GAUSSIAN_5x5 = 7
    End Enum


    ' /* Distance types for Distance Transform and M-estimators */
    ' #define CV_DIST_USER    -1  /* User defined distance */
    Public Shared ReadOnly CV_DIST_USER As Integer = -1
    ' #define CV_DIST_L1      1   /* distance = |x1-x2| + |y1-y2| */
    Public Shared ReadOnly CV_DIST_L1 As Integer = 1
    ' #define CV_DIST_L2      2   /* the simple euclidean distance */
    Public Shared ReadOnly CV_DIST_L2 As Integer = 2
    ' #define CV_DIST_C       3   /* distance = max(|x1-x2|,|y1-y2|) */
    Public Shared ReadOnly CV_DIST_C As Integer = 3
    ' #define CV_DIST_L12     4   /* L1-L2 metric: distance = 2(sqrt(1+x*x/2) - 1)) */
    Public Shared ReadOnly CV_DIST_L12 As Integer = 4
    ' #define CV_DIST_FAIR    5   /* distance = c^2(|x|/c-log(1+|x|/c)), c = 1.3998 */
    Public Shared ReadOnly CV_DIST_FAIR As Integer = 5
    ' #define CV_DIST_WELSCH  6   /* distance = c^2/2(1-exp(-(x/c)^2)), c = 2.9846 */
    Public Shared ReadOnly CV_DIST_WELSCH As Integer = 6
    ' #define CV_DIST_HUBER   7   /* distance = |x|<c ? x^2/2 : c(|x|-c/2), c=1.345 */
    Public Shared ReadOnly CV_DIST_HUBER As Integer = 7

    ' typedef float (CV_CDECL * CvDistanceFunction)(const float* a, const float* b, void* user_param);
    <UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
    Public Delegate Function CvDistanceFunction(ByRef a As Single, ByRef b As Single, userparam As IntPtr) As Single

#End Region
#Region "objdetect.hpp"

    ' #define  CV_HAAR_MAGIC_VAL	0x42500000
    Public Shared ReadOnly CV_HAAR_MAGIC_VAL As Integer = &H42500000
    ' #define CV_TYPE_NAME_HAAR	 "opencv-haar-classifier"
    Public Shared ReadOnly CV_TYPE_NAME_HAAR As String = "opencv-haar-classifier"
    ' #define CV_HAAR_FEATURE_MAX	3
    Public Shared ReadOnly CV_HAAR_FEATURE_MAX As Integer = 3

#End Region

End Class
