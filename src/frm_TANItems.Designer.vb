Partial Public Class frm_TANItems
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtvTANItems As Resco.Controls.DetailView
    Friend WithEvents lblTANItemsCaption As System.Windows.Forms.Label
    Friend WithEvents ladvTANItems As Resco.Controls.AdvancedList
    Friend WithEvents cmdTANUse As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents pnlTANItems As System.Windows.Forms.Panel
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Dim ImageCell1 As Resco.Controls.ImageCell
        Dim ImageCell2 As Resco.Controls.ImageCell
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox
        Dim ItemLink1 As Resco.Controls.ItemLink
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox
        Dim ItemTextBox4 As Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim RowTemplate2 As Resco.Controls.RowTemplate
        Dim RowTemplate3 As Resco.Controls.RowTemplate
        Dim RowTemplate4 As Resco.Controls.RowTemplate
        Dim RowTemplate5 As Resco.Controls.RowTemplate
        Dim SeparatorCell1 As Resco.Controls.SeparatorCell
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell10 As Resco.Controls.TextCell
        Dim TextCell11 As Resco.Controls.TextCell
        Dim TextCell12 As Resco.Controls.TextCell
        Dim TextCell13 As Resco.Controls.TextCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        ImageCell1 = New Resco.Controls.ImageCell
        RowTemplate2 = New Resco.Controls.RowTemplate
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        RowTemplate3 = New Resco.Controls.RowTemplate
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        ImageCell2 = New Resco.Controls.ImageCell
        RowTemplate4 = New Resco.Controls.RowTemplate
        Dim TextCell7 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell8 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell9 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell10 = New Resco.Controls.TextCell
        RowTemplate5 = New Resco.Controls.RowTemplate
        TextCell11 = New Resco.Controls.TextCell
        TextCell12 = New Resco.Controls.TextCell
        TextCell13 = New Resco.Controls.TextCell
        SeparatorCell1 = New Resco.Controls.SeparatorCell
        ItemTextBox1 = New Resco.Controls.ItemTextBox
        ItemTextBox2 = New Resco.Controls.ItemTextBox
        ItemComboBox1 = New Resco.Controls.ItemComboBox
        ItemTextBox3 = New Resco.Controls.ItemTextBox
        ItemTextBox4 = New Resco.Controls.ItemTextBox
        ItemLink1 = New Resco.Controls.ItemLink
        resources = New System.Resources.ResourceManager(GetType(frm_TANItems))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlTANItems = New System.Windows.Forms.Panel
        Me.cmdTANUse = New OpenNETCF.Windows.Forms.ButtonEx
        Me.ladvTANItems = New Resco.Controls.AdvancedList
        Me.dtvTANItems = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblTANItemsCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlTANItems
        '
        Me.pnlTANItems.BackColor = System.Drawing.Color.Transparent
        Me.pnlTANItems.Controls.Add(Me.cmdTANUse)
        Me.pnlTANItems.Controls.Add(Me.ladvTANItems)
        Me.pnlTANItems.Controls.Add(Me.dtvTANItems)
        Me.pnlTANItems.Controls.Add(Me.pnlCaption)
        Me.pnlTANItems.Size = New System.Drawing.Size(240, 270)
        '
        'cmdTANUse
        '
        Me.cmdTANUse.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdTANUse.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdTANUse.Location = New System.Drawing.Point(276, 42)
        Me.cmdTANUse.Size = New System.Drawing.Size(36, 24)
        Me.cmdTANUse.Visible = False
        '
        'ladvTANItems
        '
        Me.ladvTANItems.HeaderRow = New Resco.Controls.HeaderRow(4, New String() {""})
        Me.ladvTANItems.Location = New System.Drawing.Point(0, 132)
        Me.ladvTANItems.MultiSelect = True
        Me.ladvTANItems.SelectionMode = Resco.Controls.SelectionMode.MultiExtended
        Me.ladvTANItems.ShowHeader = True
        Me.ladvTANItems.Size = New System.Drawing.Size(240, 132)
        TextCell1.Alignment = Resco.Controls.Alignment.MiddleRight
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(0, 0, 32, 16)
        TextCell1.CellSource.ColumnName = "TANID"
        TextCell1.FormatString = "{0}:"
        TextCell1.Name = "ItemID"
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        TextCell2.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(40, 0, 168, 16)
        TextCell2.CellSource.ColumnName = "TAN"
        TextCell2.Name = "TAN"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(208, 0, 16, 16)
        ImageCell1.CellSource.ConstantData = "7"
        ImageCell1.ImageIndex = 7
        ImageCell1.ImageList = Nothing
        ImageCell1.Name = "Edit"
        RowTemplate1.CellTemplates.Add(TextCell1)
        RowTemplate1.CellTemplates.Add(TextCell2)
        RowTemplate1.CellTemplates.Add(ImageCell1)
        RowTemplate1.Name = "ItemEditable"
        TextCell3.Alignment = Resco.Controls.Alignment.MiddleRight
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(0, 0, 32, 16)
        TextCell3.FormatString = "{0}:"
        TextCell3.Name = "TANID"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        TextCell4.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(40, 0, -1, 16)
        TextCell4.Name = "TAN"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate2.CellTemplates.Add(TextCell3)
        RowTemplate2.CellTemplates.Add(TextCell4)
        RowTemplate2.Name = "ItemFixed"
        TextCell5.Alignment = Resco.Controls.Alignment.MiddleRight
        TextCell5.AutoHeight = False
        TextCell5.Bounds = New System.Drawing.Rectangle(0, 0, 32, 16)
        TextCell5.CellSource.ColumnName = "TANID"
        TextCell5.FormatString = "{0}:"
        TextCell5.Name = "TANID"
        TextCell5.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        TextCell6.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(40, 0, 168, 16)
        TextCell6.CellSource.ColumnName = "TAN"
        TextCell6.Name = "TAN"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(208, 0, 16, 16)
        ImageCell2.CellSource.ConstantData = "32"
        ImageCell2.ImageIndex = 32
        ImageCell2.ImageList = Nothing
        ImageCell2.Name = "UseTAN"
        RowTemplate3.CellTemplates.Add(TextCell5)
        RowTemplate3.CellTemplates.Add(TextCell6)
        RowTemplate3.CellTemplates.Add(ImageCell2)
        RowTemplate3.Name = "ItemUseable"
        TextCell7.Alignment = Resco.Controls.Alignment.MiddleRight
        TextCell7.AutoHeight = False
        TextCell7.Bounds = New System.Drawing.Rectangle(0, 0, 32, 16)
        TextCell7.CellSource.ColumnName = "TANID"
        TextCell7.FormatString = "{0}:"
        TextCell7.Name = "TANID"
        TextCell7.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        TextCell8.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell8.AutoHeight = False
        TextCell8.Bounds = New System.Drawing.Rectangle(40, 0, 64, 16)
        TextCell8.CellSource.ColumnName = "TAN"
        TextCell8.Name = "TAN"
        TextCell8.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        TextCell9.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell9.AutoHeight = False
        TextCell9.Bounds = New System.Drawing.Rectangle(104, 0, -1, 16)
        TextCell9.CellSource.ColumnName = "UsedTime"
        TextCell9.Name = "UsedTime"
        TextCell9.TextFont = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        TextCell10.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell10.AutoHeight = False
        TextCell10.Bounds = New System.Drawing.Rectangle(40, 16, -1, 16)
        TextCell10.CellSource.ColumnName = "UsedFor"
        TextCell10.Name = "UsedFor"
        TextCell10.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate4.CellTemplates.Add(TextCell7)
        RowTemplate4.CellTemplates.Add(TextCell8)
        RowTemplate4.CellTemplates.Add(TextCell9)
        RowTemplate4.CellTemplates.Add(TextCell10)
        RowTemplate4.Height = 32
        RowTemplate4.Name = "ItemUsed"
        TextCell11.Alignment = Resco.Controls.Alignment.MiddleRight
        TextCell11.AutoHeight = False
        TextCell11.Bounds = New System.Drawing.Rectangle(0, 0, 32, 16)
        TextCell11.Name = "Header_ID"
        TextCell11.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        TextCell12.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell12.AutoHeight = False
        TextCell12.Bounds = New System.Drawing.Rectangle(40, 0, 64, 16)
        TextCell12.Name = "Header_TAN"
        TextCell12.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        TextCell13.AutoHeight = False
        TextCell13.Bounds = New System.Drawing.Rectangle(104, 0, -1, 16)
        TextCell13.Name = "Header_Used"
        TextCell13.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        SeparatorCell1.AutoHeight = False
        SeparatorCell1.Bounds = New System.Drawing.Rectangle(0, 17, -1, 1)
        SeparatorCell1.ForeColor = System.Drawing.Color.Black
        SeparatorCell1.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        RowTemplate5.CellTemplates.Add(TextCell11)
        RowTemplate5.CellTemplates.Add(TextCell12)
        RowTemplate5.CellTemplates.Add(TextCell13)
        RowTemplate5.CellTemplates.Add(SeparatorCell1)
        RowTemplate5.Height = 17
        RowTemplate5.Name = "Header"
        Me.ladvTANItems.Templates.Add(RowTemplate1)
        Me.ladvTANItems.Templates.Add(RowTemplate2)
        Me.ladvTANItems.Templates.Add(RowTemplate3)
        Me.ladvTANItems.Templates.Add(RowTemplate4)
        Me.ladvTANItems.Templates.Add(RowTemplate5)
        '
        'dtvTANItems
        '
        Me.dtvTANItems.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Enabled = False
        ItemTextBox1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox1.Label = "dtvtxtCounter"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 255
        ItemTextBox1.Name = "dtvtxtCounter"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        ItemTextBox2.Label = "dtvtxtTAN"
        ItemTextBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MaxLength = 16
        ItemTextBox2.Name = "dtvtxtTAN"
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Label = "dtvcbxTANID"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxTANID"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.Enabled = False
        ItemTextBox3.Label = "dtvtxtTAN2"
        ItemTextBox3.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.Name = "dtvtxtTAN2"
        ItemTextBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox4.Height = 34
        ItemTextBox4.Label = "dtvtxtTANUse"
        ItemTextBox4.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox4.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox4.MaxLength = 255
        ItemTextBox4.MultiLine = True
        ItemTextBox4.Name = "dtvtxtTANUse"
        ItemTextBox4.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        ItemTextBox4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.ButtonLike = True
        ItemLink1.Height = 20
        ItemLink1.LabelHeight = 8
        ItemLink1.Name = "dtvlnkAdd"
        ItemLink1.Style = Resco.Controls.RescoItemStyle.Link
        ItemLink1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvTANItems.Items.Add(ItemTextBox1)
        Me.dtvTANItems.Items.Add(ItemTextBox2)
        Me.dtvTANItems.Items.Add(ItemComboBox1)
        Me.dtvTANItems.Items.Add(ItemTextBox3)
        Me.dtvTANItems.Items.Add(ItemTextBox4)
        Me.dtvTANItems.Items.Add(ItemLink1)
        Me.dtvTANItems.LabelWidth = 84
        Me.dtvTANItems.Location = New System.Drawing.Point(0, 36)
        Me.dtvTANItems.SeparatorWidth = 4
        Me.dtvTANItems.Size = New System.Drawing.Size(240, 96)
        Me.dtvTANItems.Visible = False
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblTANItemsCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblTANItemsCaption
        '
        Me.lblTANItemsCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTANItemsCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblTANItemsCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblTANItemsCaption.Text = "lblTANListCaption"
        Me.lblTANItemsCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_TANItems
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlTANItems)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
