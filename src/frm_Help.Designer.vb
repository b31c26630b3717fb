Partial Public Class frm_Help
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlHelp As System.Windows.Forms.Panel
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblHelpCaption As System.Windows.Forms.Label
    Friend WithEvents ladvHelp As Resco.Controls.AdvancedList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Help))
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell3 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim RowTemplate3 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell6 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell7 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell7 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell8 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell9 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell9 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell10 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell10 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell11 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim SeparatorCell2 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell3 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell4 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell5 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell6 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblHelpCaption = New System.Windows.Forms.Label
        Me.ladvHelp = New Resco.Controls.AdvancedList
        Me.pnlHelp.Controls.Add(Me.pnlCaption)
        Me.pnlHelp.Controls.Add(Me.ladvHelp)
        Me.pnlHelp.Size = New System.Drawing.Size(240, 268)
        Me.pnlCaption.Controls.Add(Me.lblHelpCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblHelpCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHelpCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblHelpCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblHelpCaption.Text = "lblCaption"
        Me.lblHelpCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ladvHelp.Border = False
        Me.ladvHelp.Location = New System.Drawing.Point(0, 36)
        Me.ladvHelp.SelectionMode = Resco.Controls.SelectionMode.single
        Me.ladvHelp.Size = New System.Drawing.Size(240, 232)
        ImageCell3.Alignment = Resco.Controls.Alignment.TopLeft
        ImageCell3.AutoHeight = False
        ImageCell3.AutoTransparent = True
        ImageCell3.Bounds = New System.Drawing.Rectangle(2, 2, 20, 20)
        ImageCell3.CellSource.ColumnIndex = 0
        ImageCell3.ImageList = Nothing
        TextCell2.AutoHeight = True
        TextCell2.Bounds = New System.Drawing.Rectangle(22, 0, -1, 16)
        TextCell2.CellSource.ColumnIndex = 1
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate2.CellTemplates.Add(ImageCell3)
        RowTemplate2.CellTemplates.Add(TextCell2)
        RowTemplate2.Height = 24
        RowTemplate2.Name = "Item"
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(8, 0, -1, 18)
        TextCell4.CellSource.ColumnIndex = 0
        TextCell4.Name = "txtOverview"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(104, 20, 16, 16)
        ImageCell4.CellSource.ConstantData = "25"
        ImageCell4.ImageIndex = 25
        ImageCell4.ImageList = Nothing
        ImageCell4.Name = "imgSafe"
        TextCell5.Alignment = Resco.Controls.Alignment.TopCenter
        TextCell5.AutoHeight = False
        TextCell5.Bounds = New System.Drawing.Rectangle(122, 20, 72, 18)
        TextCell5.CellSource.ColumnIndex = 1
        TextCell5.Name = "txtSafe"
        TextCell5.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(32, 36, 16, 16)
        ImageCell5.CellSource.ConstantData = "19"
        ImageCell5.ImageIndex = 19
        ImageCell5.ImageList = Nothing
        ImageCell5.Name = "imgCategory"
        TextCell6.Alignment = Resco.Controls.Alignment.TopCenter
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(50, 36, 72, 18)
        TextCell6.CellSource.ColumnIndex = 2
        TextCell6.Name = "txtCategory"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell6.AutoHeight = False
        ImageCell6.AutoTransparent = True
        ImageCell6.Bounds = New System.Drawing.Rectangle(176, 36, 16, 16)
        ImageCell6.CellSource.ConstantData = "20"
        ImageCell6.ImageIndex = 20
        ImageCell6.ImageList = Nothing
        ImageCell6.Name = "imgFiles"
        TextCell7.Alignment = Resco.Controls.Alignment.TopRight
        TextCell7.AutoHeight = False
        TextCell7.Bounds = New System.Drawing.Rectangle(102, 36, 72, 18)
        TextCell7.CellSource.ColumnIndex = 3
        TextCell7.Name = "txtFiles"
        TextCell7.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell7.AutoHeight = False
        ImageCell7.AutoTransparent = True
        ImageCell7.Bounds = New System.Drawing.Rectangle(8, 52, 16, 16)
        ImageCell7.CellSource.ConstantData = "26"
        ImageCell7.ImageIndex = 26
        ImageCell7.ImageList = Nothing
        ImageCell7.Name = "imgRecord"
        TextCell8.AutoHeight = False
        TextCell8.Bounds = New System.Drawing.Rectangle(26, 52, 72, 18)
        TextCell8.CellSource.ColumnIndex = 4
        TextCell8.Name = "txtRecord"
        TextCell8.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(8, 68, 16, 16)
        ImageCell8.CellSource.ConstantData = "23"
        ImageCell8.ImageIndex = 23
        ImageCell8.ImageList = Nothing
        ImageCell8.Name = "imgCard"
        TextCell9.AutoHeight = False
        TextCell9.Bounds = New System.Drawing.Rectangle(26, 68, 72, 18)
        TextCell9.CellSource.ColumnIndex = 5
        TextCell9.Name = "txtCard"
        TextCell9.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell9.AutoHeight = False
        ImageCell9.AutoTransparent = True
        ImageCell9.Bounds = New System.Drawing.Rectangle(200, 52, 16, 16)
        ImageCell9.CellSource.ConstantData = "27"
        ImageCell9.ImageIndex = 27
        ImageCell9.ImageList = Nothing
        ImageCell9.Name = "imgFile"
        TextCell10.Alignment = Resco.Controls.Alignment.TopRight
        TextCell10.AutoHeight = False
        TextCell10.Bounds = New System.Drawing.Rectangle(126, 52, 72, 18)
        TextCell10.CellSource.ColumnIndex = 6
        TextCell10.Name = "txtFile"
        TextCell10.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell10.AutoHeight = False
        ImageCell10.AutoTransparent = True
        ImageCell10.Bounds = New System.Drawing.Rectangle(200, 68, 16, 16)
        ImageCell10.CellSource.ConstantData = "28"
        ImageCell10.ImageIndex = 28
        ImageCell10.ImageList = Nothing
        ImageCell10.Name = "imgNotes"
        TextCell11.Alignment = Resco.Controls.Alignment.TopRight
        TextCell11.AutoHeight = False
        TextCell11.Bounds = New System.Drawing.Rectangle(126, 68, 72, 18)
        TextCell11.CellSource.ColumnIndex = 7
        TextCell11.Name = "txtNote"
        TextCell11.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        SeparatorCell2.AutoHeight = False
        SeparatorCell2.Bounds = New System.Drawing.Rectangle(48, 36, 128, 1)
        SeparatorCell2.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell2.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        SeparatorCell3.AutoHeight = False
        SeparatorCell3.Bounds = New System.Drawing.Rectangle(16, 44, 16, 1)
        SeparatorCell3.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell3.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        SeparatorCell4.AutoHeight = False
        SeparatorCell4.Bounds = New System.Drawing.Rectangle(16, 44, 1, 8)
        SeparatorCell4.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell5.AutoHeight = False
        SeparatorCell5.Bounds = New System.Drawing.Rectangle(192, 44, 16, 1)
        SeparatorCell5.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell5.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        SeparatorCell6.AutoHeight = False
        SeparatorCell6.Bounds = New System.Drawing.Rectangle(208, 44, 1, 8)
        SeparatorCell6.ForeColor = System.Drawing.Color.DarkGray
        RowTemplate3.CellTemplates.Add(TextCell4)
        RowTemplate3.CellTemplates.Add(ImageCell4)
        RowTemplate3.CellTemplates.Add(TextCell5)
        RowTemplate3.CellTemplates.Add(ImageCell5)
        RowTemplate3.CellTemplates.Add(TextCell6)
        RowTemplate3.CellTemplates.Add(ImageCell6)
        RowTemplate3.CellTemplates.Add(TextCell7)
        RowTemplate3.CellTemplates.Add(ImageCell7)
        RowTemplate3.CellTemplates.Add(TextCell8)
        RowTemplate3.CellTemplates.Add(ImageCell8)
        RowTemplate3.CellTemplates.Add(TextCell9)
        RowTemplate3.CellTemplates.Add(ImageCell9)
        RowTemplate3.CellTemplates.Add(TextCell10)
        RowTemplate3.CellTemplates.Add(ImageCell10)
        RowTemplate3.CellTemplates.Add(TextCell11)
        RowTemplate3.CellTemplates.Add(SeparatorCell2)
        RowTemplate3.CellTemplates.Add(SeparatorCell3)
        RowTemplate3.CellTemplates.Add(SeparatorCell4)
        RowTemplate3.CellTemplates.Add(SeparatorCell5)
        RowTemplate3.CellTemplates.Add(SeparatorCell6)
        RowTemplate3.Height = 86
        RowTemplate3.Name = "Overview"
        Me.ladvHelp.Templates.Add(RowTemplate2)
        Me.ladvHelp.Templates.Add(RowTemplate3)
        '
        'frm_Help
        '
        Me.Controls.Add(Me.pnlHelp)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
