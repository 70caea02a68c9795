''' <summary>
''' Holds SetWindowPos flag constants, an abort-if-hung message timeout constant, and Declare
''' imports of the user32 functions SetWindowPos and ShowWindow, letting managed code move, resize,
''' reorder or show native windows by handle. The flags are bit values that are combined with Or and
''' passed as wFlags; for example, SWP_NOMOVE Or SWP_NOSIZE gives &amp;H3, which keeps a window's
''' position and size. The class holds no state.
''' </summary>
Public Class Win32Functions


    ' --------------------------------------------------------------------------------
    ' [ constant declarations ]
    ' --------------------------------------------------------------------------------
    ' SetWindowPos flags
    Public Const SWP_FRAMECHANGED As Integer = &H20
    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOZORDER As Integer = &H4
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public Const SWP_NOSENDCHANGING As Integer = &H400
    ' message timeout constants
    Public Const SMTO_ABORTIFHUNG As Integer = &H2


    '=======================================================
    '              Explicit Interop with Win32
    '=======================================================

    ' =================================
    ' [ WIN32 function declarations ]
    ' =================================
    Public Declare Function SetWindowPos Lib "user32" _
    (ByVal hwnd As System.IntPtr, ByVal hWndInsertAfter As System.IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Declare Function ShowWindow Lib "user32" _
    (ByVal hWnd As System.IntPtr, ByVal nCmdShow As Integer) As Boolean

End Class
