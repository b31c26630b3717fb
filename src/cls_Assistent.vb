''' <summary>
''' Runs a first-start assistant as a chain of modal steps: an intro help page, the settings form,
''' import of sample cards, the database form and a closing help page. Cancelling any step after the
''' intro asks whether to leave. Answering Yes calls ExitAssistent, which deletes the active
''' database file and the configuration and exits the application; answering No shows the same step
''' again. SecondStep is a separate pass that loads sample categories from a language-specific XML
''' file, falling back to the default language's file.
''' </summary>
Public Class cls_Assistent
#Region " Declarations "
    Dim frmSettings As frm_Settings
    Dim frmCardImEX As frm_CardImEx
    Dim frmDB As frm_DB
    Dim strNewDB As String
#End Region

#Region " First Step "
    Public Function Assistent(ByRef Images As ImageList) As Boolean
        If ShowHelp(Nothing, Images, TBARTYPE.CANCELOKHELP, "lblHelpCaption_Assistent", _
            New String() {"Help_Assistent1", "Help_Assistent1a", "Help_Assistent1b"}, True, True) = Windows.Forms.DialogResult.Cancel Then
            ' Cancelling at the intro skips every later step. Because boolFirstRun is cleared
            ' here, boolFirstRunStep2 is not set below, and the function still returns True.
            boolFirstRun = False
        Else

#If PPC Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
#End If

            ' open frmSettings
            frmSettings = New frm_Settings(TBARTYPE.CANCELOKHELP)
' Cancelling and then answering No jumps back and shows the same form instance again; it is
' disposed only after a non-Cancel result.
again1:
            Dim OK As DialogResult = frmSettings.ShowDialog
            If OK = Windows.Forms.DialogResult.Cancel Then
                If MessageBox.Show(intLT.getMessage("msgQ_ExitAssistent"), _
                    intLT.getMessage("msgCapt_Question"), _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Return ExitAssistent()
                Else
                    GoTo again1
                End If
            End If
            ' Copies the idle seconds from the settings just confirmed into the idle timer, so
            ' this must follow the dialog.
            clsIdleTimer.INTERVAL = clsSettings.IDLESECS
            frmSettings.Dispose()

            ' write sample cards to db
#If PPC Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
#End If
            Try
                ' "##" in the sample file name becomes the current language ID. If that file is
                ' missing, the default language's file is used. Any import error is swallowed, so
                ' the assistant continues without sample cards.
                Dim strFile As String = strAppPath & "\" & strSampleCardFile.Replace("##", strLanguageID)
                If Not System.IO.File.Exists(strFile) Then
                    strFile = strAppPath & "\" & strSampleCardFile.Replace("##", strLanguageDefault)
                End If
                clsSettings.CardImport(strFile)
            Catch Ex As Exception
            End Try

            ' open frmDB
            frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, "")
again2:
            OK = frmDB.ShowDialog
            If OK = Windows.Forms.DialogResult.Cancel Then
                If MessageBox.Show(intLT.getMessage("msgQ_ExitAssistent"), _
                        intLT.getMessage("msgCapt_Question"), _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, _
                        MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Return ExitAssistent()
                Else
                    GoTo again2
                End If
            End If
            frmDB.Dispose()

' The closing help page uses the same cancel-and-confirm loop as the earlier steps.
again3:
            If ShowHelp(Nothing, Images, TBARTYPE.CANCELOKHELP, "lblHelpCaption_Assistent", _
                New String() {"Help_Assistent2", "Help_Assistent2a", "Help_Assistent2b"}, True, False) = Windows.Forms.DialogResult.Cancel Then
                If MessageBox.Show(intLT.getMessage("msgQ_ExitAssistent"), _
                        intLT.getMessage("msgCapt_Question"), _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, _
                        MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    Return ExitAssistent()
                Else
                    GoTo again3
                End If
            End If
        End If

        ' Only a run that started as a first run and got through every step flags the second step
        ' for later.
        If boolFirstRun Then boolFirstRunStep2 = True
        boolFirstRun = False

        frmDB = Nothing
        frmSettings = Nothing

        Return True

    End Function
    ''' <summary>
    ''' Runs when the user confirms leaving. The Exit call does not stop this method, so False is
    ''' still returned through Assistent to its caller.
    ''' </summary>
    Private Function ExitAssistent() As Boolean
        Dim strFile As String
        ' Reads the active database path while clsSettings is still usable; it is disposed before
        ' that file and the configuration are deleted, and dropped so that Sub Main does not
        ' dispose it again after Run.
        clsSettings.SafeGetActive(strFile, False, "")
        clsSettings.Dispose()
        clsSettings = Nothing
        If System.IO.File.Exists(strFile) Then System.IO.File.Delete(strFile)
        If System.IO.File.Exists(strConfigPath) Then System.IO.File.Delete(strConfigPath)
        Windows.Forms.Application.Exit()
        Return False
    End Function
#End Region

#Region " SecondStep "
    Public Function SecondStep(ByRef Images As ImageList, ByRef SafeClass As cls_SafeDB) As Boolean
        ' FILEOPERATION stays True for the duration of this step and is reset to False on each
        ' return path: cancel, error and success.
        clsSettings.FILEOPERATION = True
        If ShowHelp(Nothing, Images, TBARTYPE.CANCELOKHELP, "lblHelpCaption_Assistent", _
            New String() {"Help_SecondStep1", "Help_SecondStep1a", "Help_SecondStep1b"}, True, False) = Windows.Forms.DialogResult.Cancel Then
            clsSettings.FILEOPERATION = False
            Return False
        End If


#If PPC Then
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
#End If
        ' The category file is located the same way as the sample cards: the current language's
        ' file first, otherwise the default language's file.
        Dim dsCat As New DataSet("SampleCategories")
        Try
            Dim strFile As String = strAppPath & "\" & strSampleCategoryFile.Replace("##", strLanguageID)
            If Not System.IO.File.Exists(strFile) Then
                strFile = strAppPath & "\" & strSampleCategoryFile.Replace("##", strLanguageDefault)
            End If
            dsCat.ReadXml(strFile)
            ' Each row of the "Category" table becomes one category through clsSafe, with its
            ' Name, Description and Card values passed as strings.
            For Each rwCat As DataRow In dsCat.Tables("Category").Rows
                clsSafe.CategoryAdd(rwCat.Item("Name").ToString, _
                    rwCat.Item("Description").ToString, _
                    rwCat.Item("Card").ToString)
            Next
            dsCat = Nothing
        Catch Ex As Exception
#If PPC Then
            Windows.Forms.Cursor.Current = Cursors.Default
#End If
            ' A read or add failure ends the loop early and reports False; this path does not
            ' remove categories that were already added.
            clsSettings.FILEOPERATION = False
            Return False
        End Try
        clsSettings.FILEOPERATION = False
        Return True
    End Function
#End Region

End Class
