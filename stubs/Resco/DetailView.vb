' Stands in for Resco.Controls.DetailView and its items (Resco MobileForms Toolkit): a form of
' labelled input rows, each item laid out as a label and a Windows Forms editor.

Imports System.Collections.ObjectModel

Namespace Resco.Controls

    Public Enum ItemBorder
        [Single]
        None
    End Enum

    ''' <summary>
    ''' Label and value drawing are decided by LabelHeight and Height; Separator draws a line and
    ''' Empty nothing in the label place.
    ''' </summary>
    Public Enum RescoItemStyle
        Normal
        LabelTop
        Empty
        Separator
        Link
    End Enum

    Public Enum RescoComboBoxStyle
        DropDown
        DropDownList
    End Enum

    Public Class ItemEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As Global.Resco.Controls.Item

        Public Sub New(ByVal item As Global.Resco.Controls.Item)
            Me.Item = item
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Item.Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A row of a DetailView. On its own (no editor) it is a spacer or a separator; the derived
    ''' items carry an editor control.
    ''' </summary>
    Public Class Item
        Friend m_owner As DetailView
        Friend ReadOnly Editor As Control
        Private m_text As String = ""
        Private m_label As String = ""
        Private m_labelHeight As Integer
        Private m_height As Integer = 16
        Private m_visible As Boolean = True
        Private m_enabled As Boolean = True
        Private m_border As ItemBorder
        Private m_foreColor As Color
        Private m_backColor As Color
        Private m_textFont As Font

        Public Property Name As String = ""
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Friend Sub New(ByVal editor As Control)
            Me.Editor = editor
            editor.Visible = False
        End Sub

        Public Overridable Property Text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = If(value, "")
                Relayout()
            End Set
        End Property

        Public Property Label As String
            Get
                Return m_label
            End Get
            Set(ByVal value As String)
                m_label = If(value, "")
                Relayout()
            End Set
        End Property

        Public Property LabelAlignment As HorizontalAlignment

        Public Property LabelFont As Font

        ''' <summary>
        ''' Above 0 the label gets a band of its own, this high, above the value.
        ''' </summary>
        Public Property LabelHeight As Integer
            Get
                Return m_labelHeight
            End Get
            Set(ByVal value As Integer)
                m_labelHeight = value
                Relayout()
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return m_height
            End Get
            Set(ByVal value As Integer)
                m_height = value
                Relayout()
            End Set
        End Property

        ''' <summary>
        ''' A hidden item takes no room.
        ''' </summary>
        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
                Relayout()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
            Set(ByVal value As Boolean)
                m_enabled = value
                If Editor IsNot Nothing Then Editor.Enabled = value
                Relayout()
            End Set
        End Property

        Public Property Style As RescoItemStyle

        Public Property ItemBorder As ItemBorder
            Get
                Return m_border
            End Get
            Set(ByVal value As ItemBorder)
                m_border = value
                If TypeOf Editor Is TextBox Then CType(Editor, TextBox).BorderStyle = If(value = ItemBorder.None, BorderStyle.None, BorderStyle.FixedSingle)
            End Set
        End Property

        Public Property TextFont As Font
            Get
                Return m_textFont
            End Get
            Set(ByVal value As Font)
                m_textFont = value
                If Editor IsNot Nothing Then Editor.Font = value
                Relayout()
            End Set
        End Property

        Public Property TextForeColor As Color
            Get
                Return m_foreColor
            End Get
            Set(ByVal value As Color)
                m_foreColor = value
                If Editor IsNot Nothing Then Editor.ForeColor = value : Editor.Invalidate()
            End Set
        End Property

        Public Property TextBackColor As Color
            Get
                Return m_backColor
            End Get
            Set(ByVal value As Color)
                m_backColor = value
                If Editor IsNot Nothing Then Editor.BackColor = value : Editor.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Moves the focus to the item's editor and makes it the SelectedItem. Before the view can
        ''' take the focus (hidden, form not shown yet) the focus is given when the view is shown.
        ''' </summary>
        Public Sub SetFocus()
            If m_owner IsNot Nothing Then m_owner.FocusItem(Me)
        End Sub

        ''' <summary>
        ''' Height of the value part: the editor's own height when it holds one line of text.
        ''' </summary>
        Friend Overridable Function ValueHeight() As Integer
            Return m_height
        End Function

        Friend Sub Relayout()
            If m_owner IsNot Nothing Then m_owner.LayoutItems()
        End Sub

        ''' <summary>
        ''' Called after each change of the value; raises ItemChanged only when it really changed.
        ''' </summary>
        Friend Sub CheckChanged(ByRef last As Object, ByVal now As Object)
            If Object.Equals(last, now) Then Return
            last = now
            If m_owner IsNot Nothing Then m_owner.RaiseItemChanged(Me)
        End Sub
    End Class

    Public Class ItemTextBox
        Inherits Item

        Private m_last As Object = ""

        Public Sub New()
            MyBase.New(New TextBox With {.BorderStyle = BorderStyle.FixedSingle})
            AddHandler Box.TextChanged, Sub() CheckChanged(m_last, Box.Text)
        End Sub

        Private ReadOnly Property Box As TextBox
            Get
                Return CType(Editor, TextBox)
            End Get
        End Property

        ''' <summary>
        ''' A text set while the user types keeps the caret at the end.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                If value = Box.Text Then Return
                Box.Text = value
                If Box.Focused Then Box.SelectionStart = Box.TextLength
                CheckChanged(m_last, Box.Text)
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return Box.MaxLength
            End Get
            Set(ByVal value As Integer)
                Box.MaxLength = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return Box.PasswordChar
            End Get
            Set(ByVal value As Char)
                Box.PasswordChar = value
            End Set
        End Property

        Public Property MultiLine As Boolean
            Get
                Return Box.Multiline
            End Get
            Set(ByVal value As Boolean)
                Box.Multiline = value
                Relayout()
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return Box.WordWrap
            End Get
            Set(ByVal value As Boolean)
                Box.WordWrap = value
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return Box.ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                Box.ScrollBars = value
            End Set
        End Property

        Public Property SelectionStart As Integer
            Get
                Return Box.SelectionStart
            End Get
            Set(ByVal value As Integer)
                Box.SelectionStart = value
            End Set
        End Property

        Public Property SelectionLength As Integer
            Get
                Return Box.SelectionLength
            End Get
            Set(ByVal value As Integer)
                Box.SelectionLength = value
            End Set
        End Property

        Public Property SelectedText As String
            Get
                Return Box.SelectedText
            End Get
            Set(ByVal value As String)
                Box.SelectedText = value
            End Set
        End Property

        Friend Overrides Function ValueHeight() As Integer
            If Box.Multiline OrElse Height < 12 Then Return Height
            Return Math.Max(Height, Box.PreferredHeight)
        End Function
    End Class

    Public Class ItemComboBox
        Inherits Item

        Private m_last As Object = -1
        Private m_style As RescoComboBoxStyle
        ' A value set through SelectedItem before its entry was added (frm_Choice sets the storage
        ' of frm_DB before frm_DB's Load adds the entries): selected when that entry is added,
        ' unless the entries are cleared or another one is selected first.
        Private m_wanted As Object

        Public Sub New()
            MyBase.New(New ComboBox)
            AddHandler Combo.SelectedIndexChanged, Sub() CheckChanged(m_last, Combo.SelectedIndex)
        End Sub

        Private ReadOnly Property Combo As ComboBox
            Get
                Return CType(Editor, ComboBox)
            End Get
        End Property

        Public Property DropDownStyle As RescoComboBoxStyle
            Get
                Return m_style
            End Get
            Set(ByVal value As RescoComboBoxStyle)
                m_style = value
                Combo.DropDownStyle = If(value = RescoComboBoxStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        ''' <summary>
        ''' The entries as text; setting it replaces them.
        ''' </summary>
        Public Property StringData As String()
            Get
                Return Array.ConvertAll(Items, Function(o) o.ToString())
            End Get
            Set(ByVal value As String())
                Combo.Items.Clear()
                For Each s As String In value
                    Combo.Items.Add(s)
                Next
                CheckChanged(m_last, Combo.SelectedIndex)
            End Set
        End Property

        Public ReadOnly Property Items As Object()
            Get
                Dim a(Combo.Items.Count - 1) As Object
                Combo.Items.CopyTo(a, 0)
                Return a
            End Get
        End Property

        Public Sub Add(ByVal entry As Object)
            Combo.Items.Add(entry)
            If m_wanted IsNot Nothing AndAlso entry IsNot Nothing AndAlso entry.ToString() = m_wanted.ToString() Then SelectedItem = m_wanted
        End Sub

        ''' <summary>
        ''' Leaves no entries, SelectedIndex -1 and Text "".
        ''' </summary>
        Public Sub Clear()
            m_wanted = Nothing
            Combo.Items.Clear()
            Combo.Text = ""
            CheckChanged(m_last, Combo.SelectedIndex)
        End Sub

        ''' <summary>
        ''' An index past the entries selects none.
        ''' </summary>
        Public Property SelectedIndex As Integer
            Get
                Return Combo.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= Combo.Items.Count Then value = -1
                m_wanted = Nothing
                Combo.SelectedIndex = value
                CheckChanged(m_last, Combo.SelectedIndex)
            End Set
        End Property

        ''' <summary>
        ''' Selects the entry equal to the value (or with the same text); none when there is none, until
        ''' an entry with its text is added.
        ''' </summary>
        Public Property SelectedItem As Object
            Get
                Return Combo.SelectedItem
            End Get
            Set(ByVal value As Object)
                Dim found As Integer = -1
                For i As Integer = 0 To Combo.Items.Count - 1
                    If Object.Equals(Combo.Items(i), value) Then found = i : Exit For
                Next
                If found < 0 AndAlso value IsNot Nothing Then
                    For i As Integer = 0 To Combo.Items.Count - 1
                        If Combo.Items(i).ToString() = value.ToString() Then found = i : Exit For
                    Next
                End If
                SelectedIndex = found
                m_wanted = If(found < 0, value, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' The text of the selected entry ("" for none); a typed text in an editable combo box.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                If Combo.SelectedIndex >= 0 Then Return Combo.Items(Combo.SelectedIndex).ToString()
                Return If(m_style = RescoComboBoxStyle.DropDownList, "", Combo.Text)
            End Get
            Set(ByVal value As String)
                SelectedItem = value
                If Combo.SelectedIndex < 0 AndAlso m_style = RescoComboBoxStyle.DropDown Then Combo.Text = value
            End Set
        End Property

        Friend Overrides Function ValueHeight() As Integer
            If Height < 12 Then Return Height
            Return Math.Max(Height, Combo.PreferredHeight)
        End Function
    End Class

    Public Class ItemCheckBox
        Inherits Item

        Private m_last As Object = CheckState.Unchecked

        Public Sub New()
            MyBase.New(New CheckBox)
            AddHandler Box.CheckStateChanged, Sub() CheckChanged(m_last, Box.CheckState)
        End Sub

        Private ReadOnly Property Box As CheckBox
            Get
                Return CType(Editor, CheckBox)
            End Get
        End Property

        ''' <summary>
        ''' The caption next to the box.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return Box.Checked
            End Get
            Set(ByVal value As Boolean)
                Box.Checked = value
                CheckChanged(m_last, Box.CheckState)
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return Box.CheckState
            End Get
            Set(ByVal value As CheckState)
                Box.CheckState = value
                CheckChanged(m_last, Box.CheckState)
            End Set
        End Property

        Public Property ThreeState As Boolean
            Get
                Return Box.ThreeState
            End Get
            Set(ByVal value As Boolean)
                Box.ThreeState = value
            End Set
        End Property

        ''' <summary>
        ''' Stored only: a single click always toggles the box here.
        ''' </summary>
        Public Property QuickChange As Boolean

        Friend Overrides Function ValueHeight() As Integer
            If Height < 12 Then Return Height
            Return Math.Max(Height, Box.PreferredSize.Height)
        End Function
    End Class

    ''' <summary>
    ''' Clickable text (or a button when ButtonLike); a click raises ItemClick.
    ''' </summary>
    Public Class ItemLink
        Inherits Item

        Public Sub New()
            MyBase.New(New LinkBox)
            Box.Item = Me
        End Sub

        Private ReadOnly Property Box As LinkBox
            Get
                Return CType(Editor, LinkBox)
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return Box.Text
            End Get
            Set(ByVal value As String)
                Box.Text = value
            End Set
        End Property

        Public Property ButtonLike As Boolean
            Get
                Return Box.ButtonLike
            End Get
            Set(ByVal value As Boolean)
                Box.ButtonLike = value
                Box.Invalidate()
            End Set
        End Property

        Public Property TextAlign As HorizontalAlignment
            Get
                Return Box.TextAlign
            End Get
            Set(ByVal value As HorizontalAlignment)
                Box.TextAlign = value
                Box.Invalidate()
            End Set
        End Property

        Friend Overrides Function ValueHeight() As Integer
            If Height < 12 Then Return Height
            Return Math.Max(Height, Box.Font.Height + 4)
        End Function

        ''' <summary>
        ''' The editor of a link: focusable, clicked with the mouse, Enter or Space.
        ''' </summary>
        Private Class LinkBox
            Inherits Control

            Public Item As ItemLink
            Public ButtonLike As Boolean
            Public TextAlign As HorizontalAlignment

            Public Sub New()
                SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                         ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
                TabStop = True
                Cursor = Cursors.Hand
            End Sub

            Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
                MyBase.OnTextChanged(e)
                Invalidate()
            End Sub

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
                If TextAlign = HorizontalAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
                If TextAlign = HorizontalAlignment.Right Then flags = flags Or TextFormatFlags.Right
                Dim fore As Color = If(Not Enabled, SystemColors.GrayText, If(Item.TextForeColor.IsEmpty, If(ButtonLike, SystemColors.ControlText, Color.Blue), Item.TextForeColor))
                If ButtonLike Then
                    Using br As New SolidBrush(If(Item.TextBackColor.IsEmpty, SystemColors.Control, Item.TextBackColor))
                        e.Graphics.FillRectangle(br, ClientRectangle)
                    End Using
                    ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Raised)
                    TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, fore, flags)
                Else
                    Using f As New Font(Font, Font.Style Or FontStyle.Underline)
                        TextRenderer.DrawText(e.Graphics, Text, f, ClientRectangle, fore, flags)
                    End Using
                End If
                If Focused Then ControlPaint.DrawFocusRectangle(e.Graphics, ClientRectangle)
            End Sub

            Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
                MyBase.OnGotFocus(e)
                Invalidate()
            End Sub

            Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
                MyBase.OnLostFocus(e)
                Invalidate()
            End Sub

            Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
                MyBase.OnMouseClick(e)
                If e.Button = MouseButtons.Left Then Activate()
            End Sub

            ' The key pressed here: a key-up whose key went down elsewhere (closing a message box) is not a click.
            Private m_down As Keys

            Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
                MyBase.OnKeyDown(e)
                m_down = e.KeyCode
            End Sub

            Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
                MyBase.OnKeyUp(e)
                If Not e.Handled AndAlso e.KeyCode = m_down AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Space) Then Activate()
                m_down = Keys.None
            End Sub

            Private Sub Activate()
                If Item.m_owner IsNot Nothing AndAlso Item.Enabled AndAlso Item.Visible Then Item.m_owner.RaiseItemClick(Item)
            End Sub
        End Class
    End Class

    Public Class ItemCollection
        Inherits Collection(Of Global.Resco.Controls.Item)

        Private ReadOnly m_view As DetailView

        Friend Sub New(ByVal view As DetailView)
            m_view = view
        End Sub

        ''' <summary>
        ''' The item of that Name; Nothing when there is none.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Global.Resco.Controls.Item
            Get
                For Each it As Global.Resco.Controls.Item In Me
                    If it.Name = name Then Return it
                Next
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Global.Resco.Controls.Item)
            MyBase.InsertItem(index, item)
            m_view.Attach(item)
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Global.Resco.Controls.Item)
            m_view.Detach(Me(index))
            MyBase.SetItem(index, item)
            m_view.Attach(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim it As Global.Resco.Controls.Item = Me(index)
            MyBase.RemoveItem(index)
            m_view.Detach(it)
        End Sub

        Protected Overrides Sub ClearItems()
            Dim all As New List(Of Global.Resco.Controls.Item)(Me)
            MyBase.ClearItems()
            For Each it As Global.Resco.Controls.Item In all
                m_view.Detach(it)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Lays out its Items top to bottom, each as a label (LabelWidth wide, or on a band of its own
    ''' when the item has a LabelHeight) and its editor, and scrolls when they are taller than the
    ''' view. The editors' keys are raised as this control's KeyDown / KeyPress / KeyUp first, so a
    ''' handler that sets Handled keeps the key from the editor.
    ''' </summary>
    Public Class DetailView
        Inherits Control

        Public Event ItemGotFocus(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemLostFocus(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemChanged(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemClick(ByVal sender As Object, ByVal e As ItemEventArgs)

        Public ReadOnly Property Items As ItemCollection

        Private m_labelWidth As Integer = 80
        Private m_separatorWidth As Integer = 2
        Private m_scrollWidth As Integer = SystemInformation.VerticalScrollBarWidth
        Private m_selected As Global.Resco.Controls.Item
        Private m_pending As Global.Resco.Controls.Item
        Private m_top As Integer
        Private m_inLayout As Boolean
        Private WithEvents m_vs As New VScrollBar

        Public Sub New()
            Items = New ItemCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.Selectable, False)
            m_vs.Visible = False
            Controls.Add(m_vs)
        End Sub

        Public Property LabelWidth As Integer
            Get
                Return m_labelWidth
            End Get
            Set(ByVal value As Integer)
                m_labelWidth = value
                LayoutItems()
            End Set
        End Property

        Public Property SeparatorWidth As Integer
            Get
                Return m_separatorWidth
            End Get
            Set(ByVal value As Integer)
                m_separatorWidth = value
                LayoutItems()
            End Set
        End Property

        Public Property ScrollbarWidth As Integer
            Get
                Return m_scrollWidth
            End Get
            Set(ByVal value As Integer)
                m_scrollWidth = value
                LayoutItems()
            End Set
        End Property

        ''' <summary>
        ''' The item whose editor has, or last had, the focus (links never stay selected). Setting it
        ''' focuses that item.
        ''' </summary>
        Public Property SelectedItem As Global.Resco.Controls.Item
            Get
                Return m_selected
            End Get
            Set(ByVal value As Global.Resco.Controls.Item)
                m_selected = value
                If value IsNot Nothing Then value.SetFocus()
            End Set
        End Property

        Friend Sub Attach(ByVal it As Global.Resco.Controls.Item)
            it.m_owner = Me
            Dim ed As Control = it.Editor
            If ed IsNot Nothing Then
                If ed.ContextMenu Is Nothing Then ed.ContextMenu = ContextMenu
                AddHandler ed.GotFocus, AddressOf EditorGotFocus
                AddHandler ed.LostFocus, AddressOf EditorLostFocus
                AddHandler ed.MouseDown, AddressOf EditorMouseDown
                AddHandler ed.KeyDown, AddressOf EditorKeyDown
                AddHandler ed.KeyPress, AddressOf EditorKeyPress
                AddHandler ed.KeyUp, AddressOf EditorKeyUp
                ed.Tag = it
                Controls.Add(ed)
            End If
            LayoutItems()
        End Sub

        Friend Sub Detach(ByVal it As Global.Resco.Controls.Item)
            it.m_owner = Nothing
            Dim ed As Control = it.Editor
            If ed IsNot Nothing Then
                RemoveHandler ed.GotFocus, AddressOf EditorGotFocus
                RemoveHandler ed.LostFocus, AddressOf EditorLostFocus
                RemoveHandler ed.MouseDown, AddressOf EditorMouseDown
                RemoveHandler ed.KeyDown, AddressOf EditorKeyDown
                RemoveHandler ed.KeyPress, AddressOf EditorKeyPress
                RemoveHandler ed.KeyUp, AddressOf EditorKeyUp
                Controls.Remove(ed)
                ed.Visible = False
            End If
            If m_selected Is it Then m_selected = Nothing
            If m_pending Is it Then m_pending = Nothing
            LayoutItems()
        End Sub

        Private Shared Function ItemOf(ByVal editor As Object) As Global.Resco.Controls.Item
            Return CType(CType(editor, Control).Tag, Global.Resco.Controls.Item)
        End Function

        Private Sub EditorGotFocus(ByVal sender As Object, ByVal e As EventArgs)
            Dim it As Global.Resco.Controls.Item = ItemOf(sender)
            m_selected = If(TypeOf it Is ItemLink, Nothing, it)
            m_pending = Nothing
            ScrollTo(it)
            RaiseEvent ItemGotFocus(Me, New ItemEventArgs(it))
        End Sub

        Private Sub EditorLostFocus(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ItemLostFocus(Me, New ItemEventArgs(ItemOf(sender)))
        End Sub

        ''' <summary>
        ''' A right click selects the item too, so the context menu sees it as SelectedItem.
        ''' </summary>
        Private Sub EditorMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim it As Global.Resco.Controls.Item = ItemOf(sender)
            If e.Button = MouseButtons.Right AndAlso Not TypeOf it Is ItemLink Then m_selected = it
        End Sub

        Private Sub EditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Private Sub EditorKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            OnKeyPress(e)
        End Sub

        Private Sub EditorKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
            OnKeyUp(e)
        End Sub

        Friend Sub RaiseItemChanged(ByVal it As Global.Resco.Controls.Item)
            RaiseEvent ItemChanged(Me, New ItemEventArgs(it))
        End Sub

        Friend Sub RaiseItemClick(ByVal it As Global.Resco.Controls.Item)
            RaiseEvent ItemClick(Me, New ItemEventArgs(it))
        End Sub

        Friend Sub FocusItem(ByVal it As Global.Resco.Controls.Item)
            If Not TypeOf it Is ItemLink Then m_selected = it
            If it.Editor Is Nothing Then Return
            If it.Editor.CanFocus AndAlso it.Editor.Focus() Then
                m_pending = Nothing
            Else
                m_pending = it
            End If
        End Sub

        ''' <summary>
        ''' Gives the focus asked for by SetFocus before the view could take it.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible AndAlso m_pending IsNot Nothing AndAlso IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf FocusPending))
        End Sub

        Private Sub FocusPending()
            Dim it As Global.Resco.Controls.Item = m_pending
            If it IsNot Nothing AndAlso it.m_owner Is Me AndAlso it.Editor.CanFocus Then it.Editor.Focus()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            LayoutItems()
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutItems()
        End Sub

        Protected Overrides Sub OnContextMenuChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuChanged(e)
            For Each it As Global.Resco.Controls.Item In Items
                If it.Editor IsNot Nothing Then it.Editor.ContextMenu = ContextMenu
            Next
        End Sub

        Private Function RowHeight(ByVal it As Global.Resco.Controls.Item) As Integer
            If Not it.Visible Then Return 0
            Return Math.Max(0, it.LabelHeight) + Math.Max(0, it.ValueHeight())
        End Function

        Private Sub ScrollTo(ByVal it As Global.Resco.Controls.Item)
            Dim y As Integer = 0
            For Each i As Global.Resco.Controls.Item In Items
                If i Is it Then Exit For
                y += RowHeight(i)
            Next
            Dim h As Integer = RowHeight(it)
            Dim top As Integer = m_top
            If y + h > top + ClientSize.Height Then top = y + h - ClientSize.Height
            If y < top Then top = y
            If top <> m_top Then
                m_top = top
                LayoutItems()
            End If
        End Sub

        Private Sub m_vs_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles m_vs.Scroll
            m_top = e.NewValue
            LayoutItems()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            m_top -= e.Delta \ 4
            LayoutItems()
        End Sub

        ''' <summary>
        ''' Places every editor (hidden items and values below 12 pixels show none) and sets the
        ''' scroll bar; the labels are drawn in OnPaint from the same measures.
        ''' </summary>
        Friend Sub LayoutItems()
            If m_inLayout Then Return
            m_inLayout = True
            Try
                Dim total As Integer = 0
                For Each it As Global.Resco.Controls.Item In Items
                    total += RowHeight(it)
                Next
                Dim need As Boolean = total > ClientSize.Height AndAlso ClientSize.Height > 0
                m_top = If(need, Math.Max(0, Math.Min(m_top, total - ClientSize.Height)), 0)
                If need Then
                    m_vs.Bounds = New Rectangle(ClientSize.Width - m_scrollWidth, 0, m_scrollWidth, ClientSize.Height)
                    m_vs.Maximum = total - 1
                    m_vs.LargeChange = ClientSize.Height
                    m_vs.SmallChange = 16
                    m_vs.Value = m_top
                End If
                m_vs.Visible = need
                Dim w As Integer = ClientSize.Width - If(need, m_scrollWidth, 0)
                Dim x As Integer = Math.Max(0, m_labelWidth + m_separatorWidth)
                Dim y As Integer = -m_top
                For Each it As Global.Resco.Controls.Item In Items
                    Dim vh As Integer = it.ValueHeight()
                    If it.Editor IsNot Nothing Then
                        Dim show As Boolean = it.Visible AndAlso vh >= 12
                        If show Then it.Editor.Bounds = New Rectangle(x, y + it.LabelHeight, Math.Max(1, w - x), vh)
                        it.Editor.Visible = show
                    End If
                    y += RowHeight(it)
                Next
            Finally
                m_inLayout = False
            End Try
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Dim w As Integer = ClientSize.Width - If(m_vs.Visible, m_vs.Width, 0)
            Dim y As Integer = -m_top
            For Each it As Global.Resco.Controls.Item In Items
                If Not it.Visible Then Continue For
                Dim lh As Integer = it.LabelHeight, vh As Integer = it.ValueHeight()
                Dim band As Rectangle
                If lh > 0 Then
                    band = New Rectangle(0, y, w, lh)
                Else
                    band = New Rectangle(0, y, m_labelWidth, If(it.Editor Is Nothing, vh, Math.Min(vh, Math.Max(it.Editor.PreferredSize.Height, Font.Height + 6))))
                End If
                If it.Style = RescoItemStyle.Separator Then
                    Using p As New Pen(ForeColor)
                        e.Graphics.DrawLine(p, 0, band.Y + band.Height \ 2, w, band.Y + band.Height \ 2)
                    End Using
                ElseIf it.Label <> "" AndAlso band.Width > 0 AndAlso band.Height > 0 Then
                    Dim flags As TextFormatFlags = If(lh > 0, TextFormatFlags.WordBreak, TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
                    If it.LabelAlignment = HorizontalAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
                    If it.LabelAlignment = HorizontalAlignment.Right Then flags = flags Or TextFormatFlags.Right
                    TextRenderer.DrawText(e.Graphics, it.Label, If(it.LabelFont, Font), band, ForeColor, flags)
                End If
                y += lh + vh
            Next
            MyBase.OnPaint(e)
        End Sub

    End Class

End Namespace
