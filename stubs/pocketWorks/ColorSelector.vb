' Stands in for pocketWorks.int.ColorSelector (pw_cls_Colors, frm_pWColorSelector), the program's
' colour settings: six colours kept in a text file, one "Name=R,G,B" line each.

Namespace pocketWorks.int.ColorSelector

    Public Class pw_cls_Colors

        ''' <summary>
        ''' The six colours in the order GetUsedColors returns them: back, table rows, table header,
        ''' selection, menu and caption, buttons.
        ''' </summary>
        Friend Shared ReadOnly Names As String() = {"BackColor", "TableColor", "TableHeaderColor", "SelectedColor", "MenuColor", "ButtonColor"}
        Friend Shared ReadOnly Defaults As Color() = {Color.White, Color.FromArgb(240, 244, 250), Color.FromArgb(176, 196, 222), _
                                                     Color.FromArgb(255, 228, 160), Color.FromArgb(200, 216, 238), Color.FromArgb(222, 230, 242)}

        ''' <summary>
        ''' The colours saved at path; a colour the file lacks, or the whole file when it is missing
        ''' or unreadable, comes from the defaults. Never throws.
        ''' </summary>
        Public Function GetUsedColors(ByVal path As String) As Color()
            Dim colors As Color() = CType(Defaults.Clone, Color())
            Try
                For Each line As String In IO.File.ReadAllLines(LocalPath(path))
                    Dim parts As String() = line.Split("="c, ","c)
                    Dim i As Integer = Array.IndexOf(Names, parts(0).Trim)
                    If i >= 0 AndAlso parts.Length = 4 Then colors(i) = Color.FromArgb(CInt(parts(1)), CInt(parts(2)), CInt(parts(3)))
                Next
            Catch ex As Exception
            End Try
            Return colors
        End Function

        Friend Shared Sub SaveColors(ByVal path As String, ByVal colors As Color())
            Dim lines(Names.Length - 1) As String
            For i As Integer = 0 To Names.Length - 1
                lines(i) = Names(i) & "=" & colors(i).R & "," & colors(i).G & "," & colors(i).B
            Next
            IO.File.WriteAllLines(LocalPath(path), lines)
        End Sub

        ''' <summary>
        ''' The program writes Windows paths ("\"); on Linux the separator is "/".
        ''' </summary>
        Private Shared Function LocalPath(ByVal path As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return path.Replace("\", "/")
            Return path
        End Function

    End Class

    ''' <summary>
    ''' Lists the six colours; Change (or a double tap) picks one with the colour dialog. OK saves
    ''' them to the file and closes with DialogResult.OK, Cancel leaves the file as it is.
    ''' </summary>
    Public Class frm_pWColorSelector
        Inherits System.Windows.Forms.Form

        Private Shared ReadOnly Captions As String() = {"Background", "Table rows", "Table header", "Selection", "Menu and caption", "Buttons"}

        Private strPath As String
        Private colors As Color()
        Private WithEvents lbxColors As New System.Windows.Forms.ListBox
        Private WithEvents cmdChange As New System.Windows.Forms.Button
        Private WithEvents cmdOK As New System.Windows.Forms.Button
        Private cmdCancel As New System.Windows.Forms.Button

        Public Sub New(ByVal path As String, ByVal color As Color)
            strPath = path
            colors = New pw_cls_Colors().GetUsedColors(path)

            Me.Text = "Colours"
            Me.BackColor = color
            Me.Font = New Font("Tahoma", 9.0!, FontStyle.Regular)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ClientSize = New Size(240, 224)

            With lbxColors
                .Bounds = New Rectangle(8, 8, 224, 6 * 28 + 4)
                .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
                .ItemHeight = 28
                .IntegralHeight = False
                .Items.AddRange(Captions)
                .SelectedIndex = 0
            End With
            With cmdChange
                .Bounds = New Rectangle(8, 188, 72, 26)
                .Text = "Change"
            End With
            With cmdOK
                .Bounds = New Rectangle(88, 188, 68, 26)
                .Text = "OK"
            End With
            With cmdCancel
                .Bounds = New Rectangle(164, 188, 68, 26)
                .Text = "Cancel"
                .DialogResult = System.Windows.Forms.DialogResult.Cancel
            End With
            Me.Controls.AddRange(New System.Windows.Forms.Control() {lbxColors, cmdChange, cmdOK, cmdCancel})
            Me.AcceptButton = cmdOK
            Me.CancelButton = cmdCancel
        End Sub

        Private Sub lbxColors_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbxColors.DrawItem
            If e.Index < 0 Then Exit Sub
            e.DrawBackground()
            Dim swatch As New Rectangle(e.Bounds.X + 4, e.Bounds.Y + 4, 36, e.Bounds.Height - 8)
            Using brush As New SolidBrush(colors(e.Index))
                e.Graphics.FillRectangle(brush, swatch)
            End Using
            e.Graphics.DrawRectangle(Pens.Black, swatch)
            Using brush As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(Captions(e.Index), e.Font, brush, e.Bounds.X + 48, e.Bounds.Y + (e.Bounds.Height - e.Font.Height) \ 2)
            End Using
        End Sub

        Private Sub cmdChange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdChange.Click, lbxColors.DoubleClick
            Dim i As Integer = lbxColors.SelectedIndex
            If i < 0 Then Exit Sub
            Using dlg As New System.Windows.Forms.ColorDialog
                dlg.Color = colors(i)
                If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    colors(i) = dlg.Color
                    lbxColors.Invalidate()
                End If
            End Using
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Try
                pw_cls_Colors.SaveColors(strPath, colors)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Catch ex As Exception
                MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End Sub

    End Class

End Namespace
