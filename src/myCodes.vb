' Startup and shared services for a handheld code-keeping application. Main checks the license,
' may hand off to an encryption-pack install, creates the settings database on the first start,
' and loads it. It refuses to start while a safe-mode lock is still running, then loads the
' colors, registers the idle timer and runs the login form until the program closes. Locking
' happens through TimeOut, StandByLeft and Lock, which share clsSettings and clsSafe. LockCount
' counts failed unlock attempts, and the remaining helpers build toolbars, play sounds, log errors
' and read localized texts through int_pW_LanguageText.
Imports System.Data.SqlServerCe
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports pocketWorks.dev.License
Imports pocketWorks.int.ColorSelector
Imports pocketWorks
Imports pocketWorks.dev
Imports pocketWorks.int


Module modMain

    ''' <summary>
    ''' Signatures for the Locked and UnLocked events; their handlers take no arguments, and Lock
    ''' raises both events.
    ''' </summary>
    Public Delegate Sub ProgramLock()
    Public Delegate Sub ProgramUnLock()

    ' lock event
    Public Event Locked As ProgramLock
    ' unlock/first run of program event
    Public Event UnLocked As ProgramUnLock
    ' toolbar icons
    Friend limgToolBar As ImageList
    ' Datenbank mit Applikationsdaten
    Friend clsSettings As cls_SettingsDB

    ' Hintergrundfarbe
    Friend wkBackColor As Color
    ' Tabellenzeilebackcolor
    Friend wkTableColor As Color
    ' Tabellenkopfbackcolor / Statusbar
    Friend wkTableHeaderColor As Color
    ' Selection Backcolor
    Friend wkSelectedColor As Color
    ' Menübackcolor
    Friend wkMenuColor As Color
    ' Buttonbackcolor
    Friend wkButtonColor As Color
    'safe
    Friend clsSafe As cls_SafeDB
    'idle timer
    Friend clsIdleTimer As cls_IdleTimer

    Public frmLogIn As frm_LogIn
    Private frmHelp As frm_Help
    Private frmLock As frm_Lock

    'International strings
    Public strLanguageID As String = System.Globalization.CultureInfo.CurrentCulture.ToString.Substring(0, 2).ToUpper
    ''' <summary>
    ''' Module fields are set in declaration order, so this must stay above intLT, which passes it
    ''' as the fallback language.
    ''' </summary>
    Public strLanguageDefault As String = "EN"

    ''' <summary>
    ''' Reads the "myCodes" text file for the current culture once at startup; every message box in
    ''' this module gets its strings from here.
    ''' </summary>
    Public intLT As New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.TEXT, strLanguageDefault)


    'License
    Private barrRPN As Byte() = New Byte(63) {}

    ''' <summary>
    ''' barrRPN is declared just above, so it already exists when this initializer runs.
    ''' </summary>
    Public License As New pocketWorks.dev.License("pocketWorks", "myCodes", barrRPN)


    ''' <summary>
    ''' GetColors uses this to read the saved palette from strColorPath.
    ''' </summary>
    Public intColors As New pocketWorks.int.ColorSelector.pw_cls_Colors


#Region " Import/ Export "
    ' Import Typen
    Friend saImportTypes As String() = {"XML", "CSV", "myCodes lite"}
    ' Import Dateiendungen
    Friend saImportExt As String() = {"xml", "csv", "myC"}
    ' Import Typen nach neuer Passphrase
    Friend iaImportNP As Integer() = {0, 0, 1}

    ''' <summary>
    ''' Like the import arrays above, these are parallel: one index describes one format in every
    ''' array, e.g. index 2 is "Text (TAN)" written to "TAN.txt". Keep them the same length when
    ''' adding a type.
    ''' </summary>
    Friend saExportType As String() = {"XML", "Text", "Text (TAN)"}
    Friend saExportExt As String() = {"xml", "txt", "TAN.txt"}
#End Region

    ''' <summary>
    ''' Set while the module initializes; the path fields below concatenate strAppPath, so this
    ''' declaration must stay above them.
    ''' </summary>
    Public strAppPath As String = AppPath()

#Region " Samples "
    Public strSampleCategoryFile As String = "myCodes.Samples.##.xml"
    Public strSampleCardFile As String = "myCodes.Cards.##.myCc"
#End Region

    Public strFolderData As String = "\myCodes Data"

    ' Aktuelle Installationsdatei
    Public strHEPPath As String = strAppPath & "\rsaenh.ppc_sa1100.CAB"

#Region " Bildschirmformat "
    ' Geräteformat: so; ho
    Public swtScreen As screenTypeEnum = screenTypeEnum.portrait
    ' Bildschirmauflösung
    Enum screenTypeEnum
        square
        portrait
        landscape
    End Enum
#End Region

#Region " Paths "
    ' Speicherort der Farbeinstellungen
    Public strColorPath As String = strAppPath & "\colors.cfg"
    ' Speicherort der Datenbank mit den Daten
    Public strConfigPath As String = strAppPath & "\myCodes.cfg"
    ' Speicherort Error-Log
    Private strErrorLog As String = strAppPath & "\myCodes.err"
#End Region

#Region " Databasefiles "
    ''' <summary>
    ''' Extensions are kept without a leading dot.
    ''' </summary>
    Public strExtensionCardFile As String = "myCc"
    Public strExtensionDatabaseSafe As String = "myCs"
    Public strExtensionDatabaseUnSafe As String = "myCu"
    Public strExtensionSettingsBackUp As String = "myCb"
    Public strExtensionZIP As String = "Z"
#End Region

#Region " File Attachments "

    ''' <summary>
    ''' Standard file dialog filter: label|pattern pairs separated by "|", with several patterns for
    ''' one label joined by ";".
    ''' </summary>
    Public strFileFilter As String = "Text|*.txt|HTML|*.htm*|Notiz|*.pwi|Word|*.psw;*.doc|Excel|*.pxt;*.pxl;*.xls|JPEG|*.jpg*|CSV|*.csv|XML|*.xml|PDF|*.pdf"

#End Region

    ''' <summary>
    ''' Passed to SetLock once LockCount reaches its limit, and shown in the lock message.
    ''' </summary>
    Private intLockTimeMinutes As Integer = 10

    Public intPassLength As Integer = 6

    ''' <summary>
    ''' Failed unlock attempts since the last LockCount(True).
    ''' </summary>
    Private iLockCounter As Integer = 0

    'Erster Start des Programms
    Public boolFirstRun As Boolean = False

    'zweiter Start des Programms, es fehlen Lizenzdaten
    Public boolFirstRunStep2 As Boolean = False

    'Information über das Speicherformat
    Public boolFeatureMessage As Boolean = False

    ''' <summary>
    ''' SoundHint maps each value to a wave file: LOCK, UNLOCK and ALERT come from the application
    ''' folder, and the others are given by bare file name.
    ''' </summary>
    Enum SOUNDTYPE
        LOCK
        UNLOCK
        ALERT
        MENUOPEN
        MENUCLOSE
        DISABLED
        RECBEGIN
        RECEND
    End Enum

    ''' <summary>
    ''' Each name lists, left to right, the buttons FillToolBar creates, e.g. BACKADDHELPLOCK gives
    ''' back, add, help, lock.
    ''' </summary>
    Enum TBARTYPE
        HELP
        HELPEXIT
        HELPEXITLOCK
        BACK
        BACKHELP
        BACKHELPLOCK
        BACKADDHELPLOCK
        BACKADDHELP
        CANCELOKHELPLOCK
        CANCELOKHELP
        CANCELOK
    End Enum

    ''' <summary>
    ''' Order matters: the license and HEP checks run before any database exists, FirstRun must
    ''' create the config file before cls_SettingsDB opens it, and settings must be loaded before
    ''' the safe-mode check, colors and idle timer read them.
    ''' </summary>
    Sub Main()
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Prüfen ob Anwendung kopiert wurde
            If License.REGISTERED = False Then
                License.UnRegister()
            End If

            'High Encryption Pack installieren
            If InstallHEP() Then Exit Sub

            ' Bei Erstkonfiguration Konfigurationsdatei erzeugen
            boolFirstRun = FirstRun()

            ' Datenbankinstanz erzeugen
            clsSettings = New cls_SettingsDB(strConfigPath)
            ' SAFEMODE, UNLOCKTIME, IDLESECS and the colors' defaults are only valid after this
            ' call.
            clsSettings.LoadSettings()

            ' Prüfen ob Programm im Safemode gesperrt ist
            If clsSettings.SAFEMODE And DateTime.Now.CompareTo(clsSettings.UNLOCKTIME) <= 0 Then
                ' CompareTo <= 0 means now is at or before UNLOCKTIME, so the program stays closed
                ' until that moment has passed. The settings database is disposed here because the
                ' normal cleanup after Run is never reached.
                MessageBox.Show(intLT.getMessage("msgSM_Locked"), intLT.getMessage("msgCapt_myCinSafeMode"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                clsSettings.Dispose()
                Exit Sub
            End If

            ' Laden der benutzerkonfigurierten Farben
            ' FirstRun setzt Defaultwerte
            GetColors()

            ' Start IdleTimer
            clsIdleTimer = New cls_IdleTimer(clsSettings.IDLESECS)
            ' As a message filter, the idle timer sees every application message. It is added
            ' before Run so it is active from the login form on.
            OpenNETCF.Windows.Forms.ApplicationEx.AddMessageFilter(clsIdleTimer)

            ' Start App with LogIn form
            frmLogIn = New frm_LogIn
            ' Blocks until the message loop ends, e.g. after Application.Exit from Lock or
            ' LockCount; everything after this line is shutdown.
            OpenNETCF.Windows.Forms.ApplicationEx.Run(frmLogIn)

            ' Löschen der Zwischenablage
            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText("")

            ' Either object may be missing if the program ends early, hence the checks.
            If clsIdleTimer IsNot Nothing Then clsIdleTimer.Dispose()
            If clsSettings IsNot Nothing Then clsSettings.Dispose()

        Catch ex As Exception
            ' Error path for anything thrown during startup or by the message loop, including the
            ' IOException from FirstRun. It logs the error, shows the log path and waits five
            ' seconds before Main returns.
            Cursor.Current = Cursors.Default
            LogError(ex, "modMain.Main")
            MessageBox.Show(String.Format(intLT.getMessage("msgErr_ErrorExit"), strErrorLog), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Threading.Thread.Sleep(5000)
        End Try
    End Sub

#Region " Timer "

    ''' <summary>
    ''' Locks only when a safe exists, it is in safe mode, it is not already locked and no file
    ''' operation is running. A timeout during a file operation does nothing here.
    ''' </summary>
    Public Sub TimeOut()
        If clsSafe IsNot Nothing Then
            If clsSafe.SAFE AndAlso (clsSafe.LOCKED = False And clsSettings.FILEOPERATION = False) Then Lock()
        End If
    End Sub

#End Region

#Region " UnSafe "

    ' Unsafemode verlassen --> Start.frmStartMenu.Leave
    Friend Sub StandByLeft()
        ' The settings connection is reopened on every return from standby, before the safe is
        ' checked. Then a safe-mode safe is locked, while any other safe is reopened.
        Cursor.Current = Cursors.WaitCursor
        clsSettings.ReOpenConnection()
        Cursor.Current = Cursors.Default
        If clsSafe IsNot Nothing Then
            If clsSettings.FILEOPERATION = False Then
                If clsSafe.SAFE = True Then
                    If clsSafe.LOCKED = False Then
                        Lock()
                    End If
                Else
                    Cursor.Current = Cursors.WaitCursor
                    clsSafe.SafeReOpen()
                    Cursor.Current = Cursors.Default
                End If
            End If
        End If
    End Sub

#End Region

#Region " Lock Programm "

    ' Programm sperren
    Public Sub Lock()
        ' Nothing happens unless SafeLock reports success. Locked is raised before the lock dialog
        ' appears.
        If clsSafe.SafeLock Then
            'Event feuern
            RaiseEvent Locked()
            'Sperrformular aufrufen
            frmLock = New frm_Lock
            'Prüfen ob Cancel geklickt wurde und Programm verlassen
            Select Case frmLock.ShowDialog
                ' On OK the settings connection is rebuilt and the idle timer restarted, so the
                ' time spent in the lock dialog does not count toward the next timeout.
                Case DialogResult.OK
                    Cursor.Current = Cursors.WaitCursor
                    'Datenbankverbindung wieder aufbauen
                    clsSettings.ReOpenConnection()
                    clsIdleTimer.Reset()
                    frmLock.Dispose()
                    ' An exception from an UnLocked handler is only logged, so the unlock still
                    ' completes and the cursor is reset.
                    Try
                        'Event feuern
                        RaiseEvent UnLocked()
                    Catch ex As Exception
                        LogError(ex, "modMain.Lock")
                    End Try
                    Cursor.Current = Cursors.Default

                Case DialogResult.Cancel
                    ' Cancel on the lock dialog closes all forms; Run in Main then returns and the
                    ' normal shutdown follows.
                    Application.Exit()
            End Select
        End If
    End Sub

    ' Zähler für Versuch zu entsperren, Programm sperren und beenden
    Public Function LockCount(Optional ByVal Reset As Boolean = False) As Boolean
        'Reset
        If Reset = True Then
            ' Reset=True zeroes the counter; the function then returns False by default.
            iLockCounter = 0
            'Increment
        Else
            ' Each failure adds one. In safe mode the third failure (counter 3 > 2) sets a lock
            ' for intLockTimeMinutes, alerts the user, exits and returns True; calls 1 and 2
            ' return False. If SetLock fails, False is returned and every later call tries again.
            iLockCounter += 1
            If clsSettings.SAFEMODE And iLockCounter > 2 Then
                If clsSettings.SetLock(intLockTimeMinutes) Then
                    SoundHint(SOUNDTYPE.ALERT)
                    MessageBox.Show(String.Format(intLT.getMessage("msgSM_Locking"), intLockTimeMinutes.ToString), intLT.getMessage("msgCapt_SafeMode"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    ' Programm sperren und beenden
                    Application.Exit()
                    Return True
                End If
            End If
        End If

    End Function

#End Region

#Region " ErrorLog "
    ' Schreibt Programm, Ort, Name und Nachricht in das Log
    Public Sub LogError(ByRef ex As System.Exception, ByVal sender As String)
        ' Opened in append mode, so entries build up in strErrorLog across runs.
        Dim lWriter As StreamWriter = New StreamWriter(strErrorLog, True)

        ' Each entry has date and time, sender, exception type and message, optional extra
        ' details, memory figures and a separator line.
        lWriter.WriteLine(DateTime.Now.ToShortDateString & " - " & DateTime.Now.ToShortTimeString)
        lWriter.WriteLine(sender)
        lWriter.WriteLine(ex.GetType.ToString)
        lWriter.WriteLine(ex.Message)
        ' SQL CE errors also log the native error number and the first entry of the error
        ' collection.
        If TypeOf ex Is SqlCeException Then
            lWriter.WriteLine(CType(ex, SqlCeException).NativeError.ToString)
            lWriter.WriteLine(CType(ex, SqlCeException).Errors(0).Message)
        End If
        If TypeOf ex Is ObjectDisposedException Then
            lWriter.WriteLine(CType(ex, ObjectDisposedException).ObjectName)
        End If

        ' Available and total physical and virtual memory help tell low-memory failures from other
        ' errors.
        Dim MS As OpenNETCF.Win32.Core.MemoryStatus = OpenNETCF.Win32.Core.GlobalMemoryStatus()
        lWriter.WriteLine("Prog.: " & MS.AvailablePhysical & "/" & MS.TotalPhysical)
        lWriter.WriteLine("Stor.: " & MS.AvailableVirtual & "/" & MS.TotalVirtual)

        ' Release Object
        MS = Nothing

        lWriter.WriteLine("--------------------------------")
        lWriter.Close()

    End Sub
#End Region

    ' Prüft ob Erststart und ruft ensprechendes Formular auf
    Private Function FirstRun() As Boolean

        ' The first start is detected only by the missing settings database file; cls_FirstRun
        ' creates it and reports success.
        If File.Exists(strConfigPath) = False Then
            Dim clsFirstrun As New cls_FirstRun(strConfigPath)
            If clsFirstrun.FirstRun Then
                clsFirstrun.Dispose()
                Return True
            Else
                clsFirstrun.Dispose()
                Application.Exit()
                ' Application.Exit does nothing before the message loop runs: Main ends through
                ' its error path, which logs this and tells the user.
                Throw New IOException("The settings database could not be made: " & strConfigPath)
                Return False

            End If
        Else
            ' An existing config file means this is not the first start.
            Return False
        End If

    End Function

    ' High Encryption Pack installieren
    Public Function InstallHEP() As Boolean
        ' Prüfen, ob HEP noch nicht installiert wurde
        If File.Exists(strHEPPath) Then
            ' Acts only while the install CAB is still in the application folder.
            Dim clsHelper As New int_pW_Helper
            ' Prüfen, ob PPC's < 2003
            If clsHelper.GetPlatform = int_pW_Helper.Platform.PocketPC2002 Then
                ' Hinweis auf Installation
                MessageBox.Show(intLT.getMessage("msgInf_HighEncPack"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                ' Install HEP; no User Interacion 
                If clsHelper.Execute("\Windows\wceload.exe", "/noaskdest /noui """ & strHEPPath & """") Then
                    ' True makes Main end without opening the application. If Execute fails, the
                    ' function returns False by default and startup continues.
                    Return True
                End If
            Else
                ' Deinstallation File löschen, da nur für 2002 Mobile
                File.Delete(strHEPPath)
                ' On later platforms the CAB is deleted, so this check is skipped on every later
                ' start.
                clsHelper = Nothing
                Return False
            End If
        Else
            Return False
        End If

    End Function

#Region " Design "
    ' Abholen der benutzerdefinierten Farbwerte
    Public Sub GetColors()
        ' Relies on GetUsedColors returning at least six entries, in the order back, table, table
        ' header, selection, menu, button.
        Dim col As Color() = intColors.GetUsedColors(strColorPath)
        wkBackColor = col(0)
        wkTableColor = col(1)
        wkTableHeaderColor = col(2)
        wkSelectedColor = col(3)
        wkMenuColor = col(4)
        wkButtonColor = col(5)
    End Sub
#End Region

#Region " Toolbar buttons "

    ''' <summary>
    ''' Builds a new ImageList on every call. The order of these adds fixes the image indices listed
    ''' above FillToolBar.
    ''' </summary>
    Private Sub LoadToolBarImages()
        limgToolBar = New ImageList
        limgToolBar.Images.Add(GetIcon("help2"))
        limgToolBar.Images.Add(GetIcon("exit"))
        limgToolBar.Images.Add(GetIcon("text_lock"))
        limgToolBar.Images.Add(GetIcon("undo"))
        limgToolBar.Images.Add(GetIcon("add2"))
        limgToolBar.Images.Add(GetIcon("nav_left_red"))
        limgToolBar.Images.Add(GetIcon("check"))
    End Sub

    'Füllt die Toolbar mit Images
    ' 0: Help
    ' 1: Exit 
    ' 2: Lock 
    ' 3: Back -> Quit
    ' 4: Plus
    ' 5: cancel
    ' 6: check
    Public Sub FillToolBar(ByRef TBar As ToolBar, ByVal tbType As TBARTYPE)
        ' Clearing first makes a second call replace the buttons instead of adding to them. Help
        ' buttons are toggle buttons; BACKADDHELPLOCK, for example, uses images 3, 4, 0, 2.
        TBar.Buttons.Clear()

        Select Case tbType
            'Help
            Case modMain.TBARTYPE.HELP
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 0
                TBar.Buttons(0).Style = ToolBarButtonStyle.ToggleButton

            Case modMain.TBARTYPE.HELPEXITLOCK
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 0
                TBar.Buttons(0).Style = ToolBarButtonStyle.ToggleButton
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 1
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(2).ImageIndex = 2

            Case modMain.TBARTYPE.HELPEXIT
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 0
                TBar.Buttons(0).Style = ToolBarButtonStyle.ToggleButton
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 1

            Case modMain.TBARTYPE.BACK
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 3


            Case modMain.TBARTYPE.BACKHELP
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 3
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 0
                TBar.Buttons(1).Style = ToolBarButtonStyle.ToggleButton

            Case modMain.TBARTYPE.BACKHELPLOCK
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 3
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 0
                TBar.Buttons(1).Style = ToolBarButtonStyle.ToggleButton
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(2).ImageIndex = 2

            Case modMain.TBARTYPE.BACKADDHELPLOCK
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 3
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 4
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(2).ImageIndex = 0
                TBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(3).ImageIndex = 2

            Case modMain.TBARTYPE.BACKADDHELP
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 3
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 4
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(2).ImageIndex = 0
                TBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton

            Case modMain.TBARTYPE.CANCELOKHELPLOCK
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 5
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 6
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(2).ImageIndex = 0
                TBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(3).ImageIndex = 2

            Case modMain.TBARTYPE.CANCELOKHELP
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 5
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 6
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(2).ImageIndex = 0
                TBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton

            Case modMain.TBARTYPE.CANCELOK
                LoadToolBarImages()
                TBar.ImageList = limgToolBar
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(0).ImageIndex = 5
                TBar.Buttons.Add(New ToolBarButton)
                TBar.Buttons(1).ImageIndex = 6

        End Select

        ' The handheld shows the toolbar in its bottom bar, below the 240x268 client area.
        TBar.Dock = DockStyle.Bottom
        ' FindForm needs the toolbar to be on a form already. With a toolbar 26 pixels high the
        ' form's client size becomes 240x294.
        TBar.FindForm.ClientSize = New Size(240, 268 + TBar.Height)

    End Sub

#End Region

#Region " Others "
    ' Abholen der ApplicationPath
    Public Function AppPath() As String
        ' Directory of the running assembly, without a trailing backslash, so the paths above add
        ' "\" themselves.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    End Function

    ' Transparenz bei Bildern simulieren
    ' TransparentImageAttribute geht nicht unter CF
    Public Function FakeTransparency(ByRef bmp As Bitmap, ByVal bgcolor As Color) As Bitmap

        ' Ausgabebild erzeugen
        Dim retBmp As New Bitmap(bmp.Width, bmp.Height)
        ' Graphicsobjekt erzeugen
        Dim g As Graphics = Graphics.FromImage(retBmp)

        ' Rechteck zum füllen mit hintergrundfarbe
        Dim bgRect As New Rectangle(0, 0, bmp.Width, bmp.Height)

        ' Pinsel definieren
        Dim bgBrush As New SolidBrush(bgcolor)
        ' mit Bgfarbe füllen
        g.FillRectangle(bgBrush, bgRect)

        ' Composites bmp onto a filled background: pixels matching the key color are skipped, so
        ' the background color shows there. The caller owns the new bitmap, and bmp is not
        ' changed.
        Dim ia As New System.Drawing.Imaging.ImageAttributes

        ' Key Color bestimmen
        Dim kc As Color = bmp.GetPixel(1, 1)
        ' The key color is taken from pixel (1,1), so bmp must be at least 2x2. Only that exact
        ' color becomes transparent, because the low and high keys are equal.
        ia.SetColorKey(kc, kc)

        ' Image inkl. Transparenz in Retbmp zeichnen
        Dim r As New Rectangle(0, 0, bmp.Width, bmp.Height)
        g.DrawImage(bmp, r, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, ia)

        ia.Dispose()
        bgBrush.Dispose()
        g.Dispose()

        Return retBmp

    End Function

    ' Get Icon from Resource
    Private Function GetIcon(ByVal IconName As String) As Icon
        Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' The resource name is the assembly name, a dot, IconName and ".ico", e.g.
        ' "myCodes.help2.ico" for an assembly named myCodes; a missing resource fails inside the
        ' Icon constructor.
        Return New Icon(myAssembly.GetManifestResourceStream(myAssembly.GetName.Name & "." & IconName & ".ico"))
    End Function

    ' Convert special chars like <,>,&
    Public Function XMLEscape(ByVal Text As String) As String
        Try
            ' The ampersand must be replaced first; otherwise the entities made by the later
            ' replacements would be escaped again, turning "<" into "&amp;lt;" instead of "&lt;".
            ' A Nothing input fails inside the Try and comes back as Nothing.
            Return Text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        Catch ex As Exception
            Return Text
        End Try
    End Function

    ' Create new Guid
    Public Function NewGUID() As String
        Return OpenNETCF.GuidEx.NewGuid.ToString
    End Function

    ' Play sounds
    Public Function SoundHint(ByVal sndType As SOUNDTYPE)
        ' The file is chosen for every type, but playback happens only when the SOUND setting is
        ' on.
        Dim sndPlayer As New OpenNETCF.Windows.Forms.SoundPlayer

        Select Case sndType
            Case SOUNDTYPE.ALERT
                sndPlayer.SoundLocation = (strAppPath & "/alert.wav")
            Case SOUNDTYPE.LOCK
                sndPlayer.SoundLocation = (strAppPath & "/lock.wav")
            Case SOUNDTYPE.UNLOCK
                sndPlayer.SoundLocation = (strAppPath & "/unlock.wav")
            Case SOUNDTYPE.MENUOPEN
                sndPlayer.SoundLocation = ("MenuPop.wav")
            Case SOUNDTYPE.MENUCLOSE
                sndPlayer.SoundLocation = ("hwandsw.wav")
            Case SOUNDTYPE.DISABLED
                sndPlayer.SoundLocation = ("Default.wav")
            Case SOUNDTYPE.RECBEGIN
                sndPlayer.SoundLocation = ("Voicbeep.wav")
            Case SOUNDTYPE.RECEND
                sndPlayer.SoundLocation = ("RecEnd.wav")
        End Select

        If clsSettings.SOUND Then
            Select Case sndType
                ' wait for stream to end
                Case SOUNDTYPE.ALERT
                    ' ALERT plays synchronously, so in LockCount the message box appears only
                    ' after the alert has finished; every other sound plays asynchronously.
                    sndPlayer.PlaySync()
                Case Else
                    sndPlayer.Play()
            End Select

        End If
        sndPlayer = Nothing
    End Function

    ''' <summary>
    ''' Shows a modal help form built from the arguments, returns its DialogResult, then disposes
    ''' the form and clears the field.
    ''' </summary>
    Public Function ShowHelp(ByRef Menu As MainMenu, ByRef Images As ImageList, ByVal ToolBarType As TBARTYPE, ByVal Caption As String, ByVal Texts() As String, Optional ByVal EnableButtons As Boolean = False, Optional ByVal Overview As Boolean = False) As DialogResult
        frmHelp = New frm_Help(Texts, Images, Menu, Caption, ToolBarType, EnableButtons, Overview)
        ShowHelp = frmHelp.ShowDialog
        frmHelp.Dispose()
        frmHelp = Nothing
    End Function

#End Region

End Module

''' <summary>
''' Loads one language XML file into a DataSet. It tries the current culture first, then the given
''' default language. getMessage reads texts from the columns of the first row of the first table.
''' </summary>
Public Class int_pW_LanguageText

    Enum FileType
        TEXT
        HELP
        STD
    End Enum

    Private dsetData As DataSet
    Private strAppPath As String = AppPath()
    Private strFileName As String
    ''' <summary>
    ''' The first two letters of the culture name, e.g. "de-DE" gives "de", uppercased in the file
    ''' name.
    ''' </summary>
    Private LanguageID As String = System.Globalization.CultureInfo.CurrentCulture.ToString.Substring(0, 2)
    Private boolError As Boolean

    Public Sub New(ByVal ProductName As String, ByVal TextType As FileType, Optional ByVal DefaultLanguage As String = "EN")

        Select Case TextType
            Case FileType.TEXT
                ' E.g. product "myCodes" with TEXT under a German culture reads "<app
                ' folder>\myCodes.DE.xml"; HELP and STD add ".Help" or ".Std" before the language.
                strFileName = strAppPath & "\" & ProductName & "." & LanguageID.ToUpper & ".xml"
            Case FileType.HELP
                strFileName = strAppPath & "\" & ProductName & ".Help." & LanguageID.ToUpper & ".xml"
            Case FileType.STD
                strFileName = strAppPath & "\" & ProductName & ".Std." & LanguageID.ToUpper & ".xml"
        End Select

        dsetData = New DataSet(ProductName)

        Try
            dsetData.ReadXml(strFileName)
        Catch ex As Exception
            Try
                Select Case TextType
                    Case FileType.TEXT
                        ' The fallback uses DefaultLanguage exactly as passed, without uppercasing
                        ' it.
                        dsetData.ReadXml(strAppPath & "\" & ProductName & "." & DefaultLanguage & ".xml")
                    Case FileType.HELP
                        dsetData.ReadXml(strAppPath & "\" & ProductName & ".Help." & DefaultLanguage & ".xml")
                    Case FileType.STD
                        dsetData.ReadXml(strAppPath & "\" & ProductName & ".Std." & DefaultLanguage & ".xml")
                End Select
            Catch ex1 As Exception
                ' Both files failed to load, so every later getMessage call returns the language
                ' error marker.
                boolError = True
            End Try

        End Try
    End Sub

    ' Abholen der gewünschten Nachricht via ItemID
    Public Function getMessage(ByVal TextID As String) As String
        If boolError Then Return "***ERR LANG***"

        ' Tabelle initialisieren
        Dim dtTable As New DataTable
        ' All texts are columns of row 0; the column name is the TextID.
        dtTable = dsetData.Tables(0)

        Try
            ' An unknown column, an empty table or a null value throws here and yields "***ERR
            ' POS***".
            Dim strRet As String = dtTable.Rows(0).Item(TextID)
            ' Multi-line texts are stored with the literal token NEWLINE, which becomes CR LF.
            strRet = strRet.Replace("NEWLINE", vbCrLf)
            Return strRet
            'Ungültige Id
        Catch ex As Exception
            Return "***ERR POS***"
        End Try

    End Function

    ' Abholen der ApplicationPath
    Private Shared Function AppPath() As String
        ' Same result as modMain.AppPath; the strAppPath field initializer of this class calls it.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    End Function

End Class
