' Declares the user32 calls and constants for dragging a borderless form: releasing mouse capture
' and then sending WM_NCLBUTTONDOWN with HTCAPTION makes Windows treat the click as a drag on the
' title bar. Also holds a shared Word.Global instance and two shared flags.
Imports Microsoft.Office.Interop

Module Declarations

    'API для перемещения формы
    Public Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Public Const WM_NCLBUTTONDOWN As Short = &HA1S
    Public Const HTCAPTION As Short = 2

    Public WordGlobal_definst As New Word.Global

    ''' <summary>
    ''' Set by frmAbout when its logo or mail link is clicked, and reset to False each time that
    ''' form loads.
    ''' </summary>
    Public blnInet As Boolean = False
    Public blnMail As Boolean = False

End Module
