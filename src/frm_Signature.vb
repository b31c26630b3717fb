Partial Public Class frm_Signature

#Region "region: global variables"

    ''' <summary>
    ''' Picks the toolbar buttons. ShowHelp receives it too.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Only affects which caption LoadText shows.
    ''' </summary>
    Private bEdit As Boolean = False
    ''' <summary>
    ''' When True, the stylus handlers do nothing, the clear link is hidden and Closing writes
    ''' nothing back to stMem.
    ''' </summary>
    Private bViewOnly As Boolean = False

    ''' <summary>
    ''' The drawing as PNG bytes. Callers fill it after New and before ShowDialog, and read it
    ''' after OK. On OK a new stream replaces it, so a shared stream is never changed in place.
    ''' </summary>
    Friend stMem As New System.IO.MemoryStream

    ' The pad has one fixed size in every screen layout, so a stored drawing always fits. The
    ' picture box is 2 pixels larger for its border.
    Private Const intPadWidth As Integer = 232
    ''' <summary>
    ''' A 232x128 bitmap. A stored drawing of another size is drawn at the top-left corner and
    ''' clipped or padded with white.
    ''' </summary>
    Private Const intPadHeight As Integer = 128

    ''' <summary>
    ''' The one bitmap that is both drawn on and shown. pbxSignature.Image refers to it, so drawing
    ''' on it and calling Invalidate updates the display.
    ''' </summary>
    Private bmpSignature As Bitmap
    ''' <summary>
    ''' The end point of the last segment. Each new segment starts here.
    ''' </summary>
    Private ptLast As Point
    ''' <summary>
    ''' True between stylus down and up. Only while it is set does MouseMove draw.
    ''' </summary>
    Private bDrawing As Boolean = False
    ''' <summary>
    ''' Tracks whether the pad holds ink. A loaded drawing or any stroke clears it, and the clear
    ''' link sets it again. Closing refuses to save while it is True.
    ''' </summary>
    Private bEmpty As Boolean = True

#End Region

#Region "region: constructor"

    ''' <summary>
    ''' The designer's constructor. It sets no modes.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Edit only picks the caption. ViewOnly shows the drawing without the clear link and
    ''' ignores the stylus.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Edit As Boolean, ByVal ViewOnly As Boolean)
        ' Runs InitializeComponent first, so the controls exist before the modes are stored.
        Me.New()

        Me.ToolBarType = ToolBarType
        bEdit = Edit
        bViewOnly = ViewOnly

    End Sub

#End Region

#Region "region: load and setup data"

    ''' <summary>
    ''' LoadText needs bEdit and bViewOnly, and LoadData must run after the caller has filled stMem,
    ''' that is, at Load time and not in the constructor.
    ''' </summary>
    Private Sub frm_Signature_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' There is nothing to type here.
        If sipMain.Enabled = True Then
            ' The input panel is switched off because signing needs the whole screen and no text
            ' is typed.
            sipMain.Enabled = False
        End If

        ' The same handlers are removed in the Disposed handler.
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        Call LoadText()
        Call LoadColors()
        Call FillToolBar(tbarMain, ToolBarType)
        Call LoadData()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Hides the panel, and so the drawing, while locked. Any exception is swallowed.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlSignature.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlSignature.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the shared theme colours.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlSignature.BackColor = wkBackColor
        dtvSignature.BackColor = wkBackColor
        dtvSignature.Items("dtvlnkClear").TextBackColor = wkButtonColor
    End Sub

    Private Sub LoadText()
        ' ViewOnly is tested first, so it wins over Edit when both are True.
        If bViewOnly Then
            lblSignatureCaption.Text = intLT.getMessage("lblSignatureCaption_View")
        ElseIf bEdit Then
            lblSignatureCaption.Text = intLT.getMessage("lblSignatureCaption_Edit")
        Else
            lblSignatureCaption.Text = intLT.getMessage("lblSignatureCaption_New")
        End If
        dtvSignature.Items("dtvlnkClear").Text = intLT.getMessage("dtvSignaturelnkClear")
    End Sub

    ''' <summary>
    ''' The stream arrives positioned at its end, so it is read through ToArray. Bytes that are no
    ''' image leave the pad blank.
    ''' </summary>
    Private Sub LoadData()
        ' Builds a fresh white pad on every load, then copies any stored drawing onto it.
        Dim g As Graphics

        bmpSignature = New Bitmap(intPadWidth, intPadHeight)
        g = Graphics.FromImage(bmpSignature)
        g.Clear(Color.White)

        ' An empty stream leaves a white pad, and bEmpty stays True.
        If stMem.Length > 0 Then
            Try
                ' ToArray returns all the bytes whatever the stream's position, and the bitmap is
                ' read from a separate stream, so stMem is not moved.
                Dim bmpStored As New Bitmap(New System.IO.MemoryStream(stMem.ToArray))
                g.DrawImage(bmpStored, 0, 0)
                bmpStored.Dispose()
                ' Reached only after the stored image was drawn without an exception.
                bEmpty = False
            Catch ex As Exception

            End Try
        End If
        ' The graphics object is released before the bitmap is shown.
        g.Dispose()

        pbxSignature.Image = bmpSignature
        ' Hides the clear link in view-only mode.
        dtvSignature.Visible = Not bViewOnly

    End Sub

#End Region

#Region "region: drawing"

    Private Sub pbxSignature_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSignature.MouseDown
        ' View-only mode ignores the stylus. bDrawing then stays False, so MouseMove draws
        ' nothing.
        If bViewOnly Then Return
        bDrawing = True
        ptLast = New Point(e.X, e.Y)
        ' A tap leaves a dot.
        DrawTo(e.X + 1, e.Y)
    End Sub

    Private Sub pbxSignature_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSignature.MouseMove
        ' Each move adds a segment from the previous point, so a stroke is a chain of straight
        ' lines.
        If bDrawing Then DrawTo(e.X, e.Y)
    End Sub

    Private Sub pbxSignature_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSignature.MouseUp
        ' Ends the stroke. The next MouseDown starts a new one without joining it to this one.
        bDrawing = False
    End Sub

    ''' <summary>
    ''' Draws a 2-pixel black line from ptLast to (X, Y) directly on bmpSignature, then moves ptLast
    ''' there. The pen and graphics object are created and disposed on each call.
    ''' </summary>
    Private Sub DrawTo(ByVal X As Integer, ByVal Y As Integer)
        Dim g As Graphics = Graphics.FromImage(bmpSignature)
        Dim penInk As New Pen(Color.Black, 2)
        g.DrawLine(penInk, ptLast.X, ptLast.Y, X, Y)
        penInk.Dispose()
        g.Dispose()
        ptLast = New Point(X, Y)
        bEmpty = False
        ' Repaints the picture box from the changed bitmap.
        pbxSignature.Invalidate()
    End Sub

    ''' <summary>
    ''' Clearing whitens the same bitmap instead of making a new one, so pbxSignature keeps showing
    ''' it.
    ''' </summary>
    Private Sub dtvSignature_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSignature.ItemClick
        If e.Name = "dtvlnkClear" Then
            Dim g As Graphics = Graphics.FromImage(bmpSignature)
            g.Clear(Color.White)
            g.Dispose()
            bEmpty = True
            pbxSignature.Invalidate()
        End If
    End Sub

#End Region

#Region "region: toolbar routines"

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            ' Cancel: Closing leaves stMem as it was.
            Case 5
                ' CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            ' OK: Closing encodes the pad into a new stMem, or refuses when it is empty.
            Case 6
                ' OK
                Me.DialogResult = Windows.Forms.DialogResult.OK

            ' Back also sets OK. In view-only mode Closing skips the save.
            Case 3
                ' BACK (view only)
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case 0
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)

                ' The help pages depend on the mode. Help for the help button is always added, and
                ' help for the lock button only when clsSafe.SAFE is True.
                Dim lstHelp As New List(Of String)
                If bViewOnly Then
                    lstHelp.AddRange(New String() {"Help_Signature_View1", "Help_cmdBack"})
                Else
                    lstHelp.AddRange(New String() {"Help_Signature1", "Help_Signature2", "Help_cmdCancel", "Help_cmdOK"})
                End If
                lstHelp.Add("Help_cmdHelp")
                If clsSafe.SAFE = True Then lstHelp.Add("Help_cmdLock")

                ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", lstHelp.ToArray, False, False)

                ' The help button is a toggle; it is released after help is shown.
                e.Button.Pushed = False

            Case 2
                ' LOCK
                Call Lock()

        End Select
    End Sub

#End Region

#Region "region: save drawing"

    ''' <summary>
    ''' Runs on disposal, so the lock handlers stay attached for the whole time the form is shown.
    ''' </summary>
    Private Sub frm_Signature_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The lock events are Shared: a window that is gone lets go of them.
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
    End Sub

    Private Sub frm_Signature_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A locked safe keeps the form open with a warning sound, and nothing is saved.
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
            Return
        End If

        ' Stops a stroke that was still in progress when the form began to close.
        bDrawing = False

        ' Saves on any result other than Cancel, including OK and Back. View-only mode never
        ' saves.
        If bViewOnly = False And Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then

            If bEmpty Then
                MessageBox.Show(intLT.getMessage("msgInf_NoNoteTaken"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' Keeps the form open until something is drawn or Cancel is chosen.
                e.Cancel = True
                Return
            End If

            Dim stNew As New System.IO.MemoryStream
            ' After Save the new stream's position is at its end, which is why LoadData reads
            ' through ToArray.
            bmpSignature.Save(stNew, System.Drawing.Imaging.ImageFormat.Png)
            ' Replaces the reference instead of writing into the old stream, so whoever passed the
            ' old one in still holds unchanged bytes.
            stMem = stNew

        End If

        ' Leaves the input panel off for the caller.
        If sipMain.Enabled = True Then
            sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region "region: sizing"

    ''' <summary>
    ''' The ratio tests are the same as in the other forms: 320x240 gives 0.75, which is landscape,
    ''' and any height equal to or greater than the width is portrait.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If (Me.Height / Me.Width > 0.75 And Me.Height / Me.Width < 1) Then
            swtScreen = screenTypeEnum.square
        ElseIf (Me.Height / Me.Width >= 1) Then
            swtScreen = screenTypeEnum.portrait
        Else
            swtScreen = screenTypeEnum.landscape
        End If
        Call doResize()
    End Sub

    ''' <summary>
    ''' The pad keeps its size in every layout. Only its x-offset changes, so that it sits centred.
    ''' </summary>
    Sub doResize()

        Select Case swtScreen
            Case screenTypeEnum.square
                pnlSignature.Bounds = New Rectangle(0, 0, 240, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblSignatureCaption.Bounds = New Rectangle(2, 8, 236, 20)
                ' (240 - 234) / 2 = 3 centres the 234-pixel box, which is the pad plus 2 border
                ' pixels. The clear link at y 168 starts just below the box, which ends at 37 +
                ' 130 = 167.
                pbxSignature.Bounds = New Rectangle(3, 37, intPadWidth + 2, intPadHeight + 2)
                dtvSignature.Bounds = New Rectangle(0, 168, 240, 20)

            Case screenTypeEnum.portrait
                pnlSignature.Bounds = New Rectangle(0, 0, 240, 268)
                pnlCaption.Bounds = New Rectangle(0, 2, 240, 32)
                lblSignatureCaption.Bounds = New Rectangle(2, 8, 236, 20)
                pbxSignature.Bounds = New Rectangle(3, 37, intPadWidth + 2, intPadHeight + 2)
                dtvSignature.Bounds = New Rectangle(0, 168, 240, 20)

            Case screenTypeEnum.landscape
                pnlSignature.Bounds = New Rectangle(0, 0, 320, 188)
                pnlCaption.Bounds = New Rectangle(0, 2, 320, 32)
                lblSignatureCaption.Bounds = New Rectangle(2, 8, 306, 20)
                ' In the 320-pixel layout, (320 - 234) / 2 = 43 centres the box. The link row
                ' moves right by 40 to match.
                pbxSignature.Bounds = New Rectangle(43, 37, intPadWidth + 2, intPadHeight + 2)
                dtvSignature.Bounds = New Rectangle(40, 168, 240, 20)

        End Select

    End Sub

#End Region

End Class
