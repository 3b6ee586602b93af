' Declares the Win32 and Video for Windows (avicap32) entry points, messages and style flags used
' to create, position, drive and destroy a video capture window. CaptureHandle and CaptureCount
' are module fields, so every caller shares them. The capture messages are all offsets from the
' base user message &H400 and are sent through SendMessageA.
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Namespace Support
Module Win32Interop

#Region "CAMERA"

    Public Const CaptureStartMessage As Short = &H400
    ''' <summary>
    ''' These constants have no As clause, so Short plus an Integer literal widens to Integer; for
    ''' example, &amp;H400 + 11 gives &amp;H40B, which is 1035.
    ''' </summary>
    Public Const CaptureDisconnectMessage = (CaptureStartMessage + 11)
    Public Const CaptureConnectMessage = (CaptureStartMessage + 10)
    Public Const CaptureFrameMessage = (CaptureStartMessage + 30)
    Public Const CaptureOverlayMessage = (CaptureStartMessage + 52)
    Public Const CapturePreviewMessage = (CaptureStartMessage + 50)
    Public Const CaptureOverlayOffMessage = (CaptureStartMessage + 53)
    ''' <summary>
    ''' lParam is marshalled AsAny, so a string, a number or a structure can be passed as the
    ''' message parameter.
    ''' </summary>
    Public Declare Function SendMessageA Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AsAny)> ByVal lParam As Object) As Integer

    Public CaptureHandle As Integer
    Public Const FlagTwo As Short = 2
    Public Const FlagOne As Short = 1
    Public Const FlagFour As Short = 4
    Public Const FlagOneSecond As Short = 1
    ''' <summary>
    ''' &amp;H40000000 is the Win32 WS_CHILD style, and VisibleWindowFlag (&amp;H10000000) is
    ''' WS_VISIBLE; they are combined with Or to form dwStyle.
    ''' </summary>
    Public Const ChildWindowFlag As Integer = &H40000000
    Public Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" _
         (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, _
         ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, _
         ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Public Declare Function DestroyWindow Lib "user32" Alias "DestroyWindow" (ByVal hWnd As Integer) As Boolean

    ' // Initiates Video For Windows.
    Public Declare Function capCreateCaptureWindowA Lib "avicap32.dll" Alias "capCreateCaptureWindowA" (ByVal lpszWindowName As String, ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Short, ByVal hWndParent As Integer, ByVal nID As Integer) As Integer
    ' // Checks for available Video Capture Drivers.
    Public Declare Function capGetDriverDescriptionA Lib "avicap32.dll" Alias "capGetDriverDescriptionA" (ByVal wDriver As Short, ByVal lpszName As String, ByVal cbName As Integer, ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean

    Public Const VisibleWindowFlag = &H10000000
    Public CaptureCount As Integer = 0

#End Region


End Module
End Namespace
