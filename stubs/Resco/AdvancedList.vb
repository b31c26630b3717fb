' Stands in for Resco.Controls.AdvancedList and its helper types (Resco MobileForms Toolkit): a list
' drawn by its own code, row by row, from templates of text, image and separator cells.

Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Resco.Controls

    Public Enum Alignment
        TopLeft
        TopCenter
        TopRight
        MiddleLeft
        MiddleCenter
        MiddleRight
    End Enum

    Public Enum SeparatorType
        Vertical
        Horizontal
        HorizontalLine
        Shadow
    End Enum

    ''' <summary>
    ''' Stored only: selection is set by the code through Row.Selected, never by a click.
    ''' </summary>
    Public Enum SelectionMode
        ByClick
        SelectHidden
        [Single]
        MultiSimple
        MultiExtended
        OneRow
    End Enum

    Public Enum BorderType
        None
        [Single]
        Sunken
    End Enum

    ''' <summary>
    ''' Where a cell takes its value: ConstantData, else ColumnName, else ColumnIndex, else the
    ''' column whose index is the cell's own position in its template.
    ''' </summary>
    Public Class CellSource
        Public Property ColumnIndex As Integer = -1
        Public Property ColumnName As String
        Public Property ConstantData As String
    End Class

    ''' <summary>
    ''' Base of the three cell types. Bounds are relative to the row; a width of -1 reaches to the
    ''' right edge of the row.
    ''' </summary>
    Public MustInherit Class Cell
        Public Property Name As String
        Public Property Bounds As Rectangle
        Public Property AutoHeight As Boolean
        Public Property Alignment As Alignment
        Public Property ForeColor As Color = Color.Empty
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property CellSource As New CellSource

        Friend MustOverride Sub Paint(ByVal g As Graphics, ByVal rc As Rectangle, ByVal value As Object, ByVal list As AdvancedList)

        Friend Shared Function AsText(ByVal value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Return value.ToString()
        End Function

        Friend Shared Function Format(ByVal a As Alignment, ByVal wrap As Boolean) As StringFormat
            Dim sf As New StringFormat
            sf.Alignment = CType(CInt(a) Mod 3, StringAlignment)
            sf.LineAlignment = If(CInt(a) < 3, StringAlignment.Near, StringAlignment.Center)
            If Not wrap Then
                sf.FormatFlags = StringFormatFlags.NoWrap
                sf.Trimming = StringTrimming.EllipsisCharacter
            End If
            Return sf
        End Function
    End Class

    Public Class TextCell
        Inherits Cell

        Public Property TextFont As Font
        Public Property FormatString As String

        ''' <summary>
        ''' FormatString is applied even when there is no value, so a cell of constant text shows it.
        ''' </summary>
        Friend Function Text(ByVal value As Object) As String
            If String.IsNullOrEmpty(FormatString) Then Return AsText(value)
            Return String.Format(FormatString, AsText(value))
        End Function

        Friend Function FontOf(ByVal list As AdvancedList) As Font
            Return If(TextFont, list.Font)
        End Function

        Friend Overrides Sub Paint(ByVal g As Graphics, ByVal rc As Rectangle, ByVal value As Object, ByVal list As AdvancedList)
            Dim col As Color = If(ForeColor.IsEmpty, list.ForeColor, ForeColor)
            Using br As New SolidBrush(col), sf As StringFormat = Format(Alignment, AutoHeight)
                g.DrawString(Text(value), FontOf(list), br, rc, sf)
            End Using
        End Sub
    End Class

    Public Class ImageCell
        Inherits Cell

        Public Property ImageList As ImageList
        Public Property ImageIndex As Integer = -1
        Public Property AutoTransparent As Boolean
        Public Property Border As BorderType

        Public Sub New()
            Alignment = Alignment.MiddleCenter
        End Sub

        ''' <summary>
        ''' The value is an index into ImageList, as a number or as text. No list, no number or an
        ''' index out of range draws nothing.
        ''' </summary>
        Friend Overrides Sub Paint(ByVal g As Graphics, ByVal rc As Rectangle, ByVal value As Object, ByVal list As AdvancedList)
            Dim idx As Integer
            If ImageList Is Nothing OrElse Not Integer.TryParse(AsText(value), idx) Then Return
            If idx < 0 OrElse idx >= ImageList.Images.Count Then Return
            Dim img As Image = ImageList.Images(idx)
            Dim w As Integer = Math.Min(img.Width, rc.Width), h As Integer = Math.Min(img.Height, rc.Height)
            Dim a As Integer = CInt(Alignment)
            Dim x As Integer = rc.X + (rc.Width - w) * (a Mod 3) \ 2
            Dim y As Integer = rc.Y + If(a < 3, 0, (rc.Height - h) \ 2)
            Dim dest As New Rectangle(x, y, w, h)
            If AutoTransparent Then
                ' The colour of the top left pixel is drawn as transparent.
                Using attr As New Imaging.ImageAttributes, bmp As New Bitmap(img)
                    Dim key As Color = bmp.GetPixel(0, 0)
                    attr.SetColorKey(key, key)
                    g.DrawImage(bmp, dest, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, attr)
                End Using
            Else
                g.DrawImage(img, dest)
            End If
            If Border = BorderType.Single Then
                g.DrawRectangle(SystemPens.WindowFrame, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
            ElseIf Border = BorderType.Sunken Then
                ControlPaint.DrawBorder3D(g, rc, Border3DStyle.SunkenOuter)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A line filling its Bounds in ForeColor. Shadow adds a light line below or to the right.
    ''' </summary>
    Public Class SeparatorCell
        Inherits Cell

        Public Property SeparatorType As SeparatorType

        Friend Overrides Sub Paint(ByVal g As Graphics, ByVal rc As Rectangle, ByVal value As Object, ByVal list As AdvancedList)
            Using br As New SolidBrush(If(ForeColor.IsEmpty, SystemColors.ControlDark, ForeColor))
                g.FillRectangle(br, rc)
            End Using
            If SeparatorType = SeparatorType.Shadow Then
                If rc.Width >= rc.Height Then
                    g.FillRectangle(SystemBrushes.ControlLightLight, rc.X, rc.Bottom, rc.Width, 1)
                Else
                    g.FillRectangle(SystemBrushes.ControlLightLight, rc.Right, rc.Y, 1, rc.Height)
                End If
            End If
        End Sub
    End Class

    Public Class CellCollection
        Inherits Collection(Of Cell)
    End Class

    Public Class RowTemplate
        Public Property BackColor As Color = Color.Empty
        Public Property Height As Integer = 16
        Public Property Name As String
        Public ReadOnly Property CellTemplates As New CellCollection

        Default Public ReadOnly Property Item(ByVal index As Integer) As Cell
            Get
                Return CellTemplates(index)
            End Get
        End Property
    End Class

    Public Class RowTemplateCollection
        Inherits Collection(Of RowTemplate)
    End Class

    ''' <summary>
    ''' One row of the list: its fields (or, when the list is bound, the record behind it) and the
    ''' template it is drawn with. Changes are drawn at once.
    ''' </summary>
    Public Class Row
        Friend m_list As AdvancedList
        Friend m_view As DataRowView
        Private m_data() As Object
        Private m_template As Integer
        Private m_selTemplate As Integer
        Private m_selected As Boolean

        Public Sub New(ByVal templateIndex As Integer, ByVal selectedTemplateIndex As Integer, ByVal fieldCount As Integer)
            m_template = templateIndex
            m_selTemplate = selectedTemplateIndex
            ReDim m_data(fieldCount - 1)
        End Sub

        Public Sub New(ByVal templateIndex As Integer, ByVal selectedTemplateIndex As Integer, ByVal data As String())
            Me.New(templateIndex, selectedTemplateIndex, data.Length)
            data.CopyTo(m_data, 0)
        End Sub

        ''' <summary>
        ''' A column past the last field has no value: Nothing.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As Object
            Get
                If m_view IsNot Nothing Then
                    If index >= 0 AndAlso index < m_view.Row.Table.Columns.Count Then Return m_view(index)
                    Return Nothing
                End If
                If index >= 0 AndAlso index < m_data.Length Then Return m_data(index)
                Return Nothing
            End Get
            Set(ByVal value As Object)
                If m_view IsNot Nothing Then m_view(index) = value Else m_data(index) = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' The column of that name of the bound record; Nothing on rows that are not bound.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal columnName As String) As Object
            Get
                If m_view Is Nothing OrElse Not m_view.Row.Table.Columns.Contains(columnName) Then Return Nothing
                Return m_view(columnName)
            End Get
        End Property

        Public ReadOnly Property TemplateIndex As Integer
            Get
                Return m_template
            End Get
        End Property

        Public Property SelectedTemplateIndex As Integer
            Get
                Return m_selTemplate
            End Get
            Set(ByVal value As Integer)
                m_selTemplate = value
                Changed()
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return m_selected
            End Get
            Set(ByVal value As Boolean)
                m_selected = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' SelectedTemplateIndex while the row is selected, TemplateIndex otherwise.
        ''' </summary>
        Public ReadOnly Property CurrentTemplateIndex As Integer
            Get
                Return If(m_selected, m_selTemplate, m_template)
            End Get
        End Property

        ''' <summary>
        ''' The template the row is drawn with now; Nothing while the row is in no list.
        ''' </summary>
        Public ReadOnly Property Template As RowTemplate
            Get
                If m_list Is Nothing Then Return Nothing
                Dim i As Integer = CurrentTemplateIndex
                If i < 0 OrElse i >= m_list.Templates.Count Then Return Nothing
                Return m_list.Templates(i)
            End Get
        End Property

        Private Sub Changed()
            If m_list IsNot Nothing Then m_list.RowsChanged()
        End Sub
    End Class

    ''' <summary>
    ''' The fixed row at the top (AdvancedList.HeaderRow) or bottom (FooterRow).
    ''' </summary>
    Public Class HeaderRow
        Inherits Row

        Public Sub New(ByVal templateIndex As Integer, ByVal data As String())
            MyBase.New(templateIndex, templateIndex, data)
        End Sub
    End Class

    Public Class RowCollection
        Inherits Collection(Of Row)

        Private ReadOnly m_list As AdvancedList

        Friend Sub New(ByVal list As AdvancedList)
            m_list = list
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Row)
            item.m_list = m_list
            MyBase.InsertItem(index, item)
            m_list.RowsChanged()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Row)
            item.m_list = m_list
            MyBase.SetItem(index, item)
            m_list.RowsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            m_list.RowsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            m_list.RowsChanged()
        End Sub
    End Class

    Public Class RowEventArgs
        Inherits EventArgs

        Public ReadOnly Property DataRow As Row

        Public Sub New(ByVal row As Row)
            DataRow = row
        End Sub
    End Class

    ''' <summary>
    ''' RowIndex counts DataRows from the top (-2: the footer); CellIndex is the position of the
    ''' clicked cell in the row's template (-1: none).
    ''' </summary>
    Public Class CellEventArgs
        Inherits RowEventArgs

        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property CellIndex As Integer

        Public Sub New(ByVal rowIndex As Integer, ByVal cellIndex As Integer, ByVal row As Row)
            MyBase.New(row)
            Me.RowIndex = rowIndex
            Me.CellIndex = cellIndex
        End Sub
    End Class

    ''' <summary>
    ''' A list that draws each row from its template. The Text of the control is never drawn.
    ''' </summary>
    Public Class AdvancedList
        Inherits Control

        Public Event CellClick(ByVal sender As Object, ByVal e As CellEventArgs)
        Public Event FooterClick(ByVal sender As Object, ByVal e As CellEventArgs)

        Public Property Border As Boolean = True
        Public Property GridLines As Boolean = True
        Public Property GridColor As Color = Color.Gray
        Public Property MultiSelect As Boolean
        Public Property SelectionMode As SelectionMode
        Public Property TemplateIndex As Integer
        Public Property SelectedTemplateIndex As Integer
        Public ReadOnly Property Templates As New RowTemplateCollection
        Public ReadOnly Property DataRows As RowCollection

        Private m_showHeader As Boolean
        Private m_showFooter As Boolean
        Private m_header As HeaderRow
        Private m_footer As HeaderRow
        Private m_source As Object
        Private m_bound As IList
        Private m_scrollWidth As Integer = SystemInformation.VerticalScrollBarWidth
        Private m_top As Integer
        Private m_focusOnShow As Boolean
        Private WithEvents m_vs As New VScrollBar
        Private Shared s_measure As Graphics = Graphics.FromImage(New Bitmap(1, 1))

        Public Sub New()
            DataRows = New RowCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            TabStop = True
            m_vs.Visible = False
            Controls.Add(m_vs)
        End Sub

        Public Property ShowHeader As Boolean
            Get
                Return m_showHeader
            End Get
            Set(ByVal value As Boolean)
                m_showHeader = value
                RowsChanged()
            End Set
        End Property

        Public Property ShowFooter As Boolean
            Get
                Return m_showFooter
            End Get
            Set(ByVal value As Boolean)
                m_showFooter = value
                RowsChanged()
            End Set
        End Property

        Public Property HeaderRow As HeaderRow
            Get
                Return m_header
            End Get
            Set(ByVal value As HeaderRow)
                m_header = value
                If value IsNot Nothing Then value.m_list = Me
                RowsChanged()
            End Set
        End Property

        Public Property FooterRow As HeaderRow
            Get
                Return m_footer
            End Get
            Set(ByVal value As HeaderRow)
                m_footer = value
                If value IsNot Nothing Then value.m_list = Me
                RowsChanged()
            End Set
        End Property

        Public Property ScrollbarWidth As Integer
            Get
                Return m_scrollWidth
            End Get
            Set(ByVal value As Integer)
                m_scrollWidth = value
                RowsChanged()
            End Set
        End Property

        ''' <summary>
        ''' A DataTable (read through its DefaultView) or a DataView. DataRows gets one row per record
        ''' at once, drawn with TemplateIndex / SelectedTemplateIndex, and is built again whenever the
        ''' source reports a change.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return m_source
            End Get
            Set(ByVal value As Object)
                If TypeOf m_bound Is IBindingList Then RemoveHandler CType(m_bound, IBindingList).ListChanged, AddressOf SourceChanged
                m_source = value
                If TypeOf value Is IListSource Then
                    m_bound = CType(value, IListSource).GetList()
                Else
                    m_bound = TryCast(value, IList)
                End If
                If TypeOf m_bound Is IBindingList Then AddHandler CType(m_bound, IBindingList).ListChanged, AddressOf SourceChanged
                SourceChanged(Nothing, Nothing)
            End Set
        End Property

        Private Sub SourceChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            DataRows.Clear()
            If m_bound Is Nothing Then Return
            For Each o As Object In m_bound
                Dim r As New Row(TemplateIndex, SelectedTemplateIndex, 0)
                r.m_view = TryCast(o, DataRowView)
                DataRows.Add(r)
            Next
        End Sub

        ''' <summary>
        ''' A list that is still hidden takes the focus when it is shown.
        ''' </summary>
        Public Shadows Function Focus() As Boolean
            m_focusOnShow = Not CanFocus
            Return MyBase.Focus()
        End Function

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible AndAlso m_focusOnShow AndAlso CanFocus Then
                m_focusOnShow = False
                MyBase.Focus()
            End If
        End Sub

        Friend Sub RowsChanged()
            UpdateScroll()
            Invalidate()
        End Sub

        Private Function TemplateOf(ByVal r As Row) As RowTemplate
            Dim i As Integer = r.CurrentTemplateIndex
            If i < 0 OrElse i >= Templates.Count Then Return Nothing
            Return Templates(i)
        End Function

        ''' <summary>
        ''' The rectangle of a cell in a row at (0, 0) of the given width, grown by extra (the height
        ''' AutoHeight text added to the row): AutoHeight text cells and vertical separators grow,
        ''' AutoHeight horizontal separators move down.
        ''' </summary>
        Private Shared Function CellRect(ByVal c As Cell, ByVal rowWidth As Integer, ByVal rowHeight As Integer, ByVal extra As Integer) As Rectangle
            Dim b As Rectangle = c.Bounds
            If b.Width < 0 Then b.Width = rowWidth - b.X
            If b.Height < 0 Then b.Height = rowHeight - b.Y
            If c.AutoHeight AndAlso extra > 0 Then
                If TypeOf c Is SeparatorCell AndAlso b.Height <= 1 Then
                    b.Y += extra
                Else
                    b.Height += extra
                End If
            End If
            Return b
        End Function

        Private Function Value(ByVal r As Row, ByVal c As Cell, ByVal index As Integer) As Object
            If c.CellSource.ConstantData IsNot Nothing Then Return c.CellSource.ConstantData
            If Not String.IsNullOrEmpty(c.CellSource.ColumnName) Then Return r(c.CellSource.ColumnName)
            If c.CellSource.ColumnIndex >= 0 Then Return r(c.CellSource.ColumnIndex)
            Return r(index)
        End Function

        ''' <summary>
        ''' The template height plus what AutoHeight text cells need beyond their Bounds to show
        ''' their text wrapped.
        ''' </summary>
        Private Function RowHeight(ByVal r As Row, ByVal width As Integer) As Integer
            Dim t As RowTemplate = TemplateOf(r)
            If t Is Nothing Then Return 0
            Dim extra As Integer = 0
            For i As Integer = 0 To t.CellTemplates.Count - 1
                Dim tc As TextCell = TryCast(t.CellTemplates(i), TextCell)
                If tc IsNot Nothing AndAlso tc.AutoHeight Then
                    Dim b As Rectangle = CellRect(tc, width, t.Height, 0)
                    Dim need As SizeF = s_measure.MeasureString(tc.Text(Value(r, tc, i)), tc.FontOf(Me), Math.Max(b.Width, 1))
                    extra = Math.Max(extra, CInt(Math.Ceiling(need.Height)) - b.Height)
                End If
            Next
            Return t.Height + extra
        End Function

        Private Function HeaderHeight() As Integer
            If Not m_showHeader OrElse m_header Is Nothing Then Return 0
            Return RowHeight(m_header, ClientSize.Width)
        End Function

        Private Function FooterHeight() As Integer
            If Not m_showFooter OrElse m_footer Is Nothing Then Return 0
            Return RowHeight(m_footer, ClientSize.Width)
        End Function

        ''' <summary>
        ''' The area between header and footer where DataRows scroll.
        ''' </summary>
        Private Function Body() As Rectangle
            Dim top As Integer = HeaderHeight()
            Return New Rectangle(0, top, ClientSize.Width, Math.Max(0, ClientSize.Height - top - FooterHeight()))
        End Function

        Private Function RowWidth() As Integer
            Return ClientSize.Width - If(m_vs.Visible, m_vs.Width, 0)
        End Function

        Private Sub UpdateScroll()
            Dim body As Rectangle = Me.Body()
            Dim total As Integer = 0
            For Each r As Row In DataRows
                total += RowHeight(r, ClientSize.Width - m_scrollWidth)
            Next
            Dim need As Boolean = total > body.Height AndAlso body.Height > 0
            m_top = If(need, Math.Max(0, Math.Min(m_top, total - body.Height)), 0)
            If need Then
                m_vs.Bounds = New Rectangle(ClientSize.Width - m_scrollWidth, body.Y, m_scrollWidth, body.Height)
                m_vs.Maximum = total - 1
                m_vs.LargeChange = Math.Max(1, body.Height)
                m_vs.SmallChange = 16
                m_vs.Value = m_top
            End If
            m_vs.Visible = need
        End Sub

        Private Sub m_vs_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles m_vs.Scroll
            m_top = e.NewValue
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not m_vs.Visible Then Return
            m_top = Math.Max(0, Math.Min(m_top - e.Delta \ 4, m_vs.Maximum - m_vs.LargeChange + 1))
            m_vs.Value = m_top
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScroll()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If CanFocus AndAlso Not Focused Then MyBase.Focus()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            Dim body As Rectangle = Me.Body()
            Dim w As Integer = RowWidth()
            g.SetClip(body)
            Dim y As Integer = body.Y - m_top
            For Each r As Row In DataRows
                Dim h As Integer = RowHeight(r, w)
                If y + h > body.Y AndAlso y < body.Bottom Then PaintRow(g, r, y, w, h)
                y += h
                If y >= body.Bottom Then Exit For
            Next
            g.ResetClip()
            If body.Y > 0 Then PaintRow(g, m_header, 0, ClientSize.Width, body.Y)
            If body.Bottom < ClientSize.Height Then PaintRow(g, m_footer, body.Bottom, ClientSize.Width, ClientSize.Height - body.Bottom)
            If Border Then g.DrawRectangle(SystemPens.WindowFrame, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintRow(ByVal g As Graphics, ByVal r As Row, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
            Dim t As RowTemplate = TemplateOf(r)
            If t Is Nothing Then Return
            If Not t.BackColor.IsEmpty AndAlso t.BackColor.A > 0 Then
                Using br As New SolidBrush(t.BackColor)
                    g.FillRectangle(br, 0, y, w, h)
                End Using
            End If
            Dim state As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(0, y)
            g.IntersectClip(New Rectangle(0, 0, w, h))
            For i As Integer = 0 To t.CellTemplates.Count - 1
                Dim c As Cell = t.CellTemplates(i)
                Dim rc As Rectangle = CellRect(c, w, h, h - t.Height)
                If Not c.BackColor.IsEmpty AndAlso c.BackColor.A > 0 Then
                    Using br As New SolidBrush(c.BackColor)
                        g.FillRectangle(br, rc)
                    End Using
                End If
                c.Paint(g, rc, Value(r, c, i), Me)
            Next
            g.Restore(state)
            If GridLines Then
                Using p As New Pen(GridColor)
                    g.DrawLine(p, 0, y + h - 1, w, y + h - 1)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' The last cell in template order whose rectangle holds the point; -1 for none.
        ''' </summary>
        Private Function HitCell(ByVal r As Row, ByVal p As Point, ByVal w As Integer, ByVal h As Integer) As Integer
            Dim t As RowTemplate = TemplateOf(r)
            If t Is Nothing Then Return -1
            For i As Integer = t.CellTemplates.Count - 1 To 0 Step -1
                If CellRect(t.CellTemplates(i), w, h, h - t.Height).Contains(p) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' A click on a data row raises CellClick, on the footer FooterClick (RowIndex -2). The
        ''' handlers may rebuild the rows, so nothing is touched after raising. The row is the one
        ''' under the mouse: Mono hands on a release that came during the menu bar's grab with the
        ''' coordinates of the form.
        ''' </summary>
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim p As Point = PointToClient(MousePosition)
            e = New MouseEventArgs(e.Button, e.Clicks, p.X, p.Y, e.Delta)
            Dim body As Rectangle = Me.Body()
            If e.Y >= body.Bottom AndAlso m_showFooter AndAlso m_footer IsNot Nothing Then
                Dim h As Integer = ClientSize.Height - body.Bottom
                RaiseEvent FooterClick(Me, New CellEventArgs(-2, HitCell(m_footer, New Point(e.X, e.Y - body.Bottom), ClientSize.Width, h), m_footer))
                Return
            End If
            If e.Y < body.Y OrElse e.X >= RowWidth() Then Return
            Dim w As Integer = RowWidth()
            Dim y As Integer = body.Y - m_top
            For i As Integer = 0 To DataRows.Count - 1
                Dim r As Row = DataRows(i)
                Dim h As Integer = RowHeight(r, w)
                If e.Y < y + h Then
                    RaiseEvent CellClick(Me, New CellEventArgs(i, HitCell(r, New Point(e.X, e.Y - y), w, h), r))
                    Return
                End If
                y += h
            Next
        End Sub

    End Class

End Namespace
