Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' The camera calls of OpenCV's highgui_c.h that the program uses, through the C API of the
''' "highgui" library (libhighgui.so; on these machines the camera stand-in of stubs/camera).
''' </summary>
Public Class HighGUI
#Region "highgui_c.h"

    ' CVAPI(CvCapture*) cvCreateCameraCapture( int index );
    <DllImport("highgui", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvCreateCameraCapture(ByVal index As Integer) As IntPtr
    End Function

    ' CVAPI(IplImage*) cvQueryFrame( CvCapture* capture );
    <DllImport("highgui", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Function cvQueryFrame(ByVal capture As IntPtr) As IntPtr
    End Function

    ' CVAPI(void) cvReleaseCapture( CvCapture** capture );
    <DllImport("highgui", CallingConvention:=CallingConvention.Cdecl)> _
    Public Shared Sub cvReleaseCapture(ByRef capture As IntPtr)
    End Sub

#End Region
End Class
