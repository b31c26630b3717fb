' Stands in for OpenNETCF.Windows.Forms.ListBoxEx and OpenNETCF.Windows.Forms.ListItem (OpenNETCF
' Smart Device Framework): an owner-drawn System.Windows.Forms.ListBox whose rows show an image of
' the ImageList and a text.

Namespace OpenNETCF.Windows.Forms

    Public Class ListItem

        Private mText As String
        Private mImageIndex As Integer

        Public Sub New(ByVal text As String, ByVal imageIndex As Integer)
            mText = text
            mImageIndex = imageIndex
        End Sub

        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = value
            End Set
        End Property

        Public ReadOnly Property ImageIndex() As Integer
            Get
                Return mImageIndex
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mText
        End Function

    End Class

    ''' <summary>
    ''' Items hold strings (text only) or ListItems (image and text). The row is selected on mouse
    ''' down, so SelectedIndex already points at the tapped row when Click fires.
    ''' </summary>
    Public Class ListBoxEx
        Inherits System.Windows.Forms.ListBox

        Private mImageList As System.Windows.Forms.ImageList
        Private mEvenItemColor As Color = SystemColors.Window
        Private mLineColor As Color = SystemColors.ControlText
        Private mShowLines As Boolean = False
        Private mShowScrollbar As Boolean = True
        Private mWrapText As Boolean = False

        Public Sub New()
            Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.IntegralHeight = False
        End Sub

        Public Property ImageList() As System.Windows.Forms.ImageList
            Get
                Return mImageList
            End Get
            Set(ByVal value As System.Windows.Forms.ImageList)
                mImageList = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Back colour of the second, fourth, ... row; the others take BackColor.
        ''' </summary>
        Public Property EvenItemColor() As Color
            Get
                Return mEvenItemColor
            End Get
            Set(ByVal value As Color)
                mEvenItemColor = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Colour of the line below each row, drawn while ShowLines is True.
        ''' </summary>
        Public Property LineColor() As Color
            Get
                Return mLineColor
            End Get
            Set(ByVal value As Color)
                mLineColor = value
                Me.Invalidate()
            End Set
        End Property

        Public Property ShowLines() As Boolean
            Get
                Return mShowLines
            End Get
            Set(ByVal value As Boolean)
                mShowLines = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Kept only: the ListBox shows its scroll bar whenever the rows do not fit.
        ''' </summary>
        Public Property ShowScrollbar() As Boolean
            Get
                Return mShowScrollbar
            End Get
            Set(ByVal value As Boolean)
                mShowScrollbar = value
            End Set
        End Property

        ''' <summary>
        ''' False: a long text ends in "..."; True: it wraps within the row.
        ''' </summary>
        Public Property WrapText() As Boolean
            Get
                Return mWrapText
            End Get
            Set(ByVal value As Boolean)
                mWrapText = value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Scrolls the least needed so that the row at index is in view.
        ''' </summary>
        Public Sub EnsureVisible(ByVal index As Integer)
            If index < 0 OrElse index >= Me.Items.Count Then Exit Sub
            Dim rows As Integer = Math.Max(1, Me.ClientSize.Height \ Me.ItemHeight)
            If index < Me.TopIndex Then
                Me.TopIndex = index
            ElseIf index >= Me.TopIndex + rows Then
                Me.TopIndex = index - rows + 1
            End If
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= Me.Items.Count Then Exit Sub
            Dim g As Graphics = e.Graphics
            Dim selected As Boolean = (e.State And System.Windows.Forms.DrawItemState.Selected) <> 0
            Dim back As Color = Me.BackColor
            If e.Index Mod 2 = 1 Then back = mEvenItemColor
            If selected Then back = SystemColors.Highlight
            Using brush As New SolidBrush(back)
                g.FillRectangle(brush, e.Bounds)
            End Using

            Dim x As Integer = e.Bounds.X + 2
            Dim item As Object = Me.Items(e.Index)
            If mImageList IsNot Nothing Then
                If TypeOf item Is ListItem Then
                    Dim i As Integer = CType(item, ListItem).ImageIndex
                    If i >= 0 AndAlso i < mImageList.Images.Count Then
                        mImageList.Draw(g, x, e.Bounds.Y + (e.Bounds.Height - mImageList.ImageSize.Height) \ 2, i)
                    End If
                End If
                x += mImageList.ImageSize.Width + 4
            End If

            Dim fore As Color = Me.ForeColor
            If selected Then fore = SystemColors.HighlightText
            Using format As New StringFormat
                format.LineAlignment = StringAlignment.Center
                format.Trimming = StringTrimming.EllipsisCharacter
                If Not mWrapText Then format.FormatFlags = StringFormatFlags.NoWrap
                Using brush As New SolidBrush(fore)
                    g.DrawString(Convert.ToString(item), Me.Font, brush, New RectangleF(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), format)
                End Using
            End Using

            If mShowLines Then
                Using pen As New Pen(mLineColor)
                    g.DrawLine(pen, e.Bounds.Left, e.Bounds.Bottom - 1, e.Bounds.Right, e.Bounds.Bottom - 1)
                End Using
            End If
        End Sub

    End Class

End Namespace
