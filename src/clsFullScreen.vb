''' <summary>
''' Switches a form to full-screen mode: removes its border and control box, maximizes it, then asks
''' the shell to hide the taskbar, the input-panel button and the Start icon for its window.
''' </summary>
Public Class clsFullScreen

#Region "Class Members"
#Region "Vars"

#End Region

#Region "API-Declarations"

#Region "CoreDll"

    Private Declare Function GetCapture Lib "coredll.dll" () As System.IntPtr
#End Region

#Region "aygshell.dll"

    'Ab CE 4 !!!
    Const SHFS_SHOWTASKBAR As Integer = &H1
    Const SHFS_HIDETASKBAR As Integer = &H2
    Const SHFS_SHOWSIPBUTTON As Integer = &H4
    Const SHFS_HIDESIPBUTTON As Integer = &H8
    Const SHFS_SHOWSTARTICON As Integer = &H10
    Const SHFS_HIDESTARTICON As Integer = &H20

    Private Declare Function SHFullScreen Lib "aygshell.dll" (ByVal hwndRequester As IntPtr, ByVal dwState As Integer) As Integer
#End Region

#End Region

#End Region

    Public Sub New(ByRef theForm As System.Windows.Forms.Form)
        Dim hWnd As IntPtr
        With theForm
            ' http://support.microsoft.com/default.aspx?scid=kb;en-us;Q300099
            ' Capture hwnd weil Borderstyle auch hwnd verändert
            .Capture = True
            ' Setting Capture makes the form's window the capture window, so GetCapture returns
            ' its handle; capture is released at once.
            hWnd = GetCapture()
            .Capture = False
            .ControlBox = False
            .MaximizeBox = False
            .FormBorderStyle = Windows.Forms.FormBorderStyle.None
            .WindowState = FormWindowState.Maximized
        End With

        ' Each flag goes in its own SHFullScreen call on the handle read above.
        SHFullScreen(hWnd, SHFS_HIDETASKBAR)
        SHFullScreen(hWnd, SHFS_HIDESIPBUTTON)
        SHFullScreen(hWnd, SHFS_HIDESTARTICON)
    End Sub
End Class
