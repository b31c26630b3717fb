Imports System.IO
Imports System.Reflection
Imports myCodes

''' <summary>
''' Sets up the program's shared state as Sub Main and the login window do: a settings database
''' made by the first-run code, the colours, the idle timer, the login window's image lists and,
''' where a job needs one, an open database.
''' </summary>
Public Module TestEnv

    ''' <summary>
    ''' The databases' folder, written the program's way (MONO_IOMAP maps it to /tmp/myCodesTests<process id>).
    ''' </summary>
    Public ReadOnly DataDir As String = "\tmp\myCodesTests" & Process.GetCurrentProcess.Id
    Private bCleanUp As Boolean

    Public Sub NewSettings()
        CloseSafe()
        ' A run of Sub Main leaves its settings disposed; a second Dispose of them throws.
        Try
            If clsSettings IsNot Nothing Then clsSettings.Dispose()
        Catch ex As NullReferenceException
        End Try
        If File.Exists(strConfigPath) Then File.Delete(strConfigPath)
        If File.Exists(strColorPath) Then File.Delete(strColorPath)
        If Directory.Exists(DataDir) Then Directory.Delete(DataDir, True)
        Directory.CreateDirectory(DataDir)
        If Not bCleanUp Then AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Directory.Delete(DataDir, True)
        bCleanUp = True
        Dim clsFirstRun As New cls_FirstRun(strConfigPath)
        Assert.True(clsFirstRun.FirstRun())
        clsFirstRun.Dispose()
        clsSettings = New cls_SettingsDB(strConfigPath)
        clsSettings.LoadSettings()
        clsSettings.SOUND = False
        GetColors()
        If clsIdleTimer Is Nothing Then clsIdleTimer = New cls_IdleTimer(clsSettings.IDLESECS)
        If frmLogIn Is Nothing OrElse frmLogIn.IsDisposed Then frmLogIn = New frm_LogIn
        With frmLogIn
            .strarrIcons = New int_pW_Helper().LoadIcons(.limgIcons, .limgSmall.Images(23), .htIcons)
        End With
    End Sub

    ''' <summary>
    ''' A new database made as frm_DB makes it (active), opened as the login window opens it.
    ''' </summary>
    Public Function NewSafe(ByVal Name As String, Optional ByVal Password As String = "") As cls_SafeDB
        CloseSafe()
        Dim strPath As String = DataDir & "\" & Name & "." & If(Password = "", strExtensionDatabaseUnSafe, strExtensionDatabaseSafe)
        Assert.True(clsSettings.SafeCreate(Name, strPath, Password <> "", Password))
        Dim strID As String = ""
        clsSettings.SafeGetActive(strPath, False, strID)
        clsSafe = New cls_SafeDB(strPath, strID)
        Assert.True(If(Password = "", clsSafe.SafeOpen(), clsSafe.SafeOpen(Password)))
        Return clsSafe
    End Function

    ''' <summary>
    ''' Raises an event of a control as the control does: through the delegate its event keeps, or
    ''' through its On... method for the events of System.Windows.Forms.
    ''' </summary>
    Public Sub Raise(ByVal Source As Object, ByVal EventName As String, ByVal e As EventArgs)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim t As Type = Source.GetType
        While t IsNot Nothing
            Dim fi As FieldInfo = t.GetField(EventName & "Event", flags)
            If fi IsNot Nothing Then
                Dim d As [Delegate] = CType(fi.GetValue(Source), [Delegate])
                If d IsNot Nothing Then d.DynamicInvoke(Source, e)
                Return
            End If
            t = t.BaseType
        End While
        Source.GetType.GetMethod("On" & EventName, flags, Nothing, New Type() {e.GetType}, Nothing).Invoke(Source, New Object() {e})
    End Sub

    ''' <summary>
    ''' The TANs of a new list as frm_TANList hands them on, numbered from 1.
    ''' </summary>
    Public Function TANTable(ByVal ParamArray TAN() As String) As DataTable
        Dim dtb As New DataTable
        dtb.Columns.Add("TANID", GetType(Integer))
        dtb.Columns.Add("TAN", GetType(String))
        For i As Integer = 0 To TAN.Length - 1
            dtb.Rows.Add(i + 1, TAN(i))
        Next
        Return dtb
    End Function

    Public Sub CloseSafe()
        If clsSafe IsNot Nothing Then clsSafe.Dispose()
        clsSafe = Nothing
    End Sub

End Module

''' <summary>
''' Answers the modal windows that a job opens, in the order they appear: each answer gets the next
''' window shown (a form or a message box). Windows without an answer left are closed with Cancel.
''' Shown lists each window as its type name or, for a message box, its text.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly seen As New HashSet(Of Form)
    Private WithEvents tmrPoll As New Timer With {.Interval = 50}
    Public ReadOnly Shown As New List(Of String)

    Public Sub New(ByVal ParamArray Answer() As Action(Of Form))
        For Each a As Action(Of Form) In Answer
            answers.Enqueue(a)
        Next
        For Each f As Form In Application.OpenForms
            seen.Add(f)
        Next
        tmrPoll.Start()
    End Sub

    ''' <summary>
    ''' An answer that closes the window with the given result.
    ''' </summary>
    Public Shared Function Press(ByVal Result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = Result
    End Function

    Public Shared Function Text(ByVal f As Form) As String
        Dim fi As FieldInfo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi Is Nothing Then Return f.GetType.Name
        Return CStr(fi.GetValue(f))
    End Function

    Private Sub tmrPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPoll.Tick
        Dim open As New List(Of Form)
        For Each f As Form In Application.OpenForms
            open.Add(f)
        Next
        For Each f As Form In open
            If seen.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
            seen.Add(f)
            Shown.Add(Text(f))
            ' Posted, so that the window's Closing (and a message box it shows) runs after this tick.
            f.BeginInvoke(If(answers.Count > 0, answers.Dequeue(), Press(DialogResult.Cancel)), f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrPoll.Stop()
        tmrPoll.Dispose()
    End Sub

End Class
