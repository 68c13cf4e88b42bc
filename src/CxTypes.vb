Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' The structures and values of OpenCV's types_c.h that the program uses, in the native layout
''' (the field order and sizes of the 64-bit build), and the inline matrix accessors of core_c.h.
''' </summary>
Public Class CxTypes
#Region "types_c.h"

    ' #define IPL_DEPTH_8U     8
    Public Shared ReadOnly IPL_DEPTH_8U As Integer = 8
    ' #define IPL_ORIGIN_BL 1
    Public Shared ReadOnly IPL_ORIGIN_BL As Integer = 1
    ' #define CV_32F  5
    Public Shared ReadOnly CV_32F As Integer = 5

    ' typedef struct _IplImage { ... } IplImage;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure IplImage
        Public nSize As Integer                 ' int  nSize;
        Public ID As Integer                    ' int  ID;
        Public nChannels As Integer             ' int  nChannels;
        Public alphaChannel As Integer          ' int  alphaChannel;
        Public depth As Integer                 ' int  depth;
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public colorModel() As Byte             ' char colorModel[4];
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public channelSeq() As Byte             ' char channelSeq[4];
        Public dataOrder As Integer             ' int  dataOrder;
        Public origin As Integer                ' int  origin;
        Public align As Integer                 ' int  align;
        Public width As Integer                 ' int  width;
        Public height As Integer                ' int  height;
        Public roi As IntPtr                    ' struct _IplROI *roi;
        Public maskROI As IntPtr                ' struct _IplImage *maskROI;
        Public imageId As IntPtr                ' void  *imageId;
        Public tileInfo As IntPtr               ' struct _IplTileInfo *tileInfo;
        Public imageSize As Integer             ' int  imageSize;
        Public imageData As IntPtr              ' char *imageData;
        Public widthStep As Integer             ' int  widthStep;
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public BorderMode() As Integer          ' int  BorderMode[4];
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public BorderConst() As Integer         ' int  BorderConst[4];
        Public imageDataOrigin As IntPtr        ' char *imageDataOrigin;
    End Structure

    ' typedef struct CvSize { int width; int height; } CvSize;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvSize
        Public width As Integer
        Public height As Integer
        Public Sub New(ByVal width As Integer, ByVal height As Integer)
            Me.width = width
            Me.height = height
        End Sub
    End Structure

    ' typedef struct CvPoint { int x; int y; } CvPoint;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvPoint
        Public x As Integer
        Public y As Integer
        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.x = x
            Me.y = y
        End Sub
    End Structure

    ' typedef struct CvPoint2D32f { float x; float y; } CvPoint2D32f;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvPoint2D32f
        Public x As Single
        Public y As Single
        Public Sub New(ByVal x As Single, ByVal y As Single)
            Me.x = x
            Me.y = y
        End Sub
    End Structure

    ' typedef struct CvScalar { double val[4]; } CvScalar;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvScalar
        Public val0 As Double
        Public val1 As Double
        Public val2 As Double
        Public val3 As Double
        Public Sub New(ByVal val0 As Double, ByVal val1 As Double, ByVal val2 As Double, ByVal val3 As Double)
            Me.val0 = val0
            Me.val1 = val1
            Me.val2 = val2
            Me.val3 = val3
        End Sub
    End Structure

    ' typedef struct CvSlice { int start_index, end_index; } CvSlice;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvSlice
        Public start_index As Integer
        Public end_index As Integer
    End Structure

    ' #define CV_WHOLE_SEQ_END_INDEX 0x3fffffff
    ' #define CV_WHOLE_SEQ  cvSlice(0, CV_WHOLE_SEQ_END_INDEX)
    Public Shared ReadOnly CV_WHOLE_SEQ As CvSlice = New CvSlice With {.start_index = 0, .end_index = &H3FFFFFFF}

    ' typedef struct CvSeq { CV_SEQUENCE_FIELDS() } CvSeq;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvSeq
        Public flags As Integer                 ' int       flags;
        Public header_size As Integer           ' int       header_size;
        Public h_prev As IntPtr                 ' struct    CvSeq* h_prev;
        Public h_next As IntPtr                 ' struct    CvSeq* h_next;
        Public v_prev As IntPtr                 ' struct    CvSeq* v_prev;
        Public v_next As IntPtr                 ' struct    CvSeq* v_next;
        Public total As Integer                 ' int       total;
        Public elem_size As Integer             ' int       elem_size;
        Public block_max As IntPtr              ' schar*    block_max;
        Public ptr As IntPtr                    ' schar*    ptr;
        Public delta_elems As Integer           ' int       delta_elems;
        Public storage As IntPtr                ' CvMemStorage* storage;
        Public free_blocks As IntPtr            ' CvSeqBlock* free_blocks;
        Public first As IntPtr                  ' CvSeqBlock* first;
    End Structure

    ' typedef struct CvContour { CV_CONTOUR_FIELDS() } CvContour;
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure CvContour
        Public seq As CvSeq                     ' CV_SEQUENCE_FIELDS()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public rect() As Integer                ' CvRect rect;
        Public color As Integer                 ' int color;
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Public reserved() As Integer            ' int reserved[3];
    End Structure

#End Region
#Region "core_c.h"

    ' CV_INLINE double cvmGet( const CvMat* mat, int row, int col )
    Public Shared Function cvmGet(ByVal mat As IntPtr, ByVal row As Integer, ByVal col As Integer) As Double
        Return cvGetReal2D(mat, row, col)
    End Function

    ' CV_INLINE void cvmSet( CvMat* mat, int row, int col, double value )
    Public Shared Sub cvmSet(ByVal mat As IntPtr, ByVal row As Integer, ByVal col As Integer, ByVal value As Double)
        cvSetReal2D(mat, row, col, value)
    End Sub

    ' CVAPI(double) cvGetReal2D( const CvArr* arr, int idx0, int idx1 );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Function cvGetReal2D(ByVal arr As IntPtr, ByVal idx0 As Integer, ByVal idx1 As Integer) As Double
    End Function

    ' CVAPI(void) cvSetReal2D( CvArr* arr, int idx0, int idx1, double value );
    <DllImport("cxcore", CallingConvention:=CallingConvention.Cdecl)> _
    Private Shared Sub cvSetReal2D(ByVal arr As IntPtr, ByVal idx0 As Integer, ByVal idx1 As Integer, ByVal value As Double)
    End Sub

#End Region
End Class
