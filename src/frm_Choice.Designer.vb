Partial Class frm_Choice
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlChoice As System.Windows.Forms.Panel
    Friend WithEvents ladvChoice As Resco.Controls.AdvancedList
    Friend WithEvents pnlChoiceMenu As System.Windows.Forms.Panel
    Friend WithEvents cmdBack As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdAdd As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents pnlChoiceHeader As System.Windows.Forms.Panel
    Friend WithEvents lblChoiceHeader As System.Windows.Forms.Label
    Friend WithEvents limgLarge As System.Windows.Forms.ImageList
    Friend WithEvents cmdOpen As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Choice))
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell9 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim RowTemplate4 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Me.limgLarge = New System.Windows.Forms.ImageList
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlChoice = New System.Windows.Forms.Panel
        Me.pnlChoiceHeader = New System.Windows.Forms.Panel
        Me.lblChoiceHeader = New System.Windows.Forms.Label
        Me.pnlChoiceMenu = New System.Windows.Forms.Panel
        Me.cmdAdd = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdBack = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdOpen = New OpenNETCF.Windows.Forms.ButtonEx
        Me.ladvChoice = New Resco.Controls.AdvancedList
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.limgLarge.ImageSize = New System.Drawing.Size(24, 24)
        '
        'pnlChoice
        '
        Me.pnlChoice.BackColor = System.Drawing.Color.Transparent
        Me.pnlChoice.Controls.Add(Me.pnlChoiceHeader)
        Me.pnlChoice.Controls.Add(Me.pnlChoiceMenu)
        Me.pnlChoice.Controls.Add(Me.ladvChoice)
        Me.pnlChoice.Size = New System.Drawing.Size(240, 270)
        '
        'pnlChoiceHeader
        '
        Me.pnlChoiceHeader.Controls.Add(Me.lblChoiceHeader)
        Me.pnlChoiceHeader.Location = New System.Drawing.Point(0, 36)
        Me.pnlChoiceHeader.Size = New System.Drawing.Size(240, 18)
        '
        'lblChoiceHeader
        '
        Me.lblChoiceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblChoiceHeader.Location = New System.Drawing.Point(0, 2)
        Me.lblChoiceHeader.Size = New System.Drawing.Size(240, 18)
        Me.lblChoiceHeader.Text = "lblChoiceHeader"
        Me.lblChoiceHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlChoiceMenu
        '
        Me.pnlChoiceMenu.Controls.Add(Me.cmdAdd)
        Me.pnlChoiceMenu.Controls.Add(Me.cmdBack)
        Me.pnlChoiceMenu.Controls.Add(Me.cmdOpen)
        Me.pnlChoiceMenu.Location = New System.Drawing.Point(0, 2)
        Me.pnlChoiceMenu.Size = New System.Drawing.Size(240, 32)
        '
        'cmdAdd
        '
        Me.cmdAdd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAdd.Location = New System.Drawing.Point(124, 4)
        Me.cmdAdd.Size = New System.Drawing.Size(112, 24)
        '
        'cmdBack
        '
        Me.cmdBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdBack.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdBack.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdBack.Location = New System.Drawing.Point(4, 4)
        Me.cmdBack.Size = New System.Drawing.Size(112, 24)
        Me.cmdBack.Text = "cmdBack"
        '
        'cmdOpen
        '
        Me.cmdOpen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdOpen.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOpen.Location = New System.Drawing.Point(248, 4)
        Me.cmdOpen.Size = New System.Drawing.Size(52, 24)
        Me.cmdOpen.Visible = False
        '
        'ladvChoice
        '
        Me.ladvChoice.Border = False
        Me.ladvChoice.DataRows.Add(New Resco.Controls.Row(0, 0, New String() {"0", "Name", "Beschreibung"}))
        Me.ladvChoice.Location = New System.Drawing.Point(0, 54)
        Me.ladvChoice.SelectionMode = Resco.Controls.SelectionMode.ByClick
        Me.ladvChoice.Size = New System.Drawing.Size(240, 216)
        RowTemplate2.BackColor = System.Drawing.Color.Transparent
        ImageCell1.Alignment = Resco.Controls.Alignment.MiddleLeft
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(0, 0, 24, 24)
        ImageCell1.CellSource.ColumnIndex = 3
        ImageCell1.ImageList = Me.limgLarge
        ImageCell1.Name = "imgSel"
        TextCell4.Alignment = Resco.Controls.Alignment.MiddleCenter
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(24, 0, 157, 24)
        TextCell4.CellSource.ColumnIndex = 1
        TextCell4.Name = "txtName"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell4.Alignment = Resco.Controls.Alignment.MiddleCenter
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(195, 0, 16, 24)
        ImageCell4.CellSource.ConstantData = "7"
        ImageCell4.ImageIndex = 7
        ImageCell4.ImageList = Nothing
        ImageCell4.Name = "imgEdit"
        ImageCell8.Alignment = Resco.Controls.Alignment.MiddleCenter
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(211, 0, 16, 24)
        ImageCell8.CellSource.ConstantData = "8"
        ImageCell8.ImageIndex = 8
        ImageCell8.ImageList = Nothing
        ImageCell8.Name = "imgDel"
        TextCell2.Alignment = Resco.Controls.Alignment.MiddleCenter
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(177, 0, 4, 24)
        TextCell2.CellSource.ColumnIndex = 2
        TextCell2.Name = "txtDesc"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell9.Alignment = Resco.Controls.Alignment.MiddleCenter
        ImageCell9.AutoHeight = False
        ImageCell9.AutoTransparent = True
        ImageCell9.Bounds = New System.Drawing.Rectangle(179, 0, 16, 24)
        ImageCell9.CellSource.ColumnIndex = 4
        ImageCell9.ImageList = Nothing
        ImageCell9.Name = "imgAction"
        RowTemplate2.CellTemplates.Add(ImageCell1)
        RowTemplate2.CellTemplates.Add(TextCell4)
        RowTemplate2.CellTemplates.Add(ImageCell4)
        RowTemplate2.CellTemplates.Add(ImageCell8)
        RowTemplate2.CellTemplates.Add(TextCell2)
        RowTemplate2.CellTemplates.Add(ImageCell9)
        RowTemplate2.Height = 24
        RowTemplate2.Name = "tmplCat"
        ImageCell2.Alignment = Resco.Controls.Alignment.MiddleLeft
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(0, 0, 24, 24)
        ImageCell2.CellSource.ColumnIndex = 3
        ImageCell2.ImageList = Me.limgLarge
        ImageCell2.Name = "imgSel"
        TextCell1.Alignment = Resco.Controls.Alignment.MiddleCenter
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(24, 0, 157, 24)
        TextCell1.CellSource.ColumnIndex = 1
        TextCell1.Name = "txtName"
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        TextCell3.Alignment = Resco.Controls.Alignment.MiddleCenter
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(177, 0, 4, 24)
        TextCell3.CellSource.ColumnIndex = 2
        TextCell3.Name = "txtDesc"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell5.Alignment = Resco.Controls.Alignment.MiddleCenter
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(179, 0, 12, 24)
        ImageCell5.CellSource.ColumnIndex = 4
        ImageCell5.ImageList = Nothing
        ImageCell5.Name = "imgAction"
        RowTemplate4.CellTemplates.Add(ImageCell2)
        RowTemplate4.CellTemplates.Add(TextCell1)
        RowTemplate4.CellTemplates.Add(TextCell3)
        RowTemplate4.CellTemplates.Add(ImageCell5)
        RowTemplate4.Height = 24
        RowTemplate4.Name = "tmplCatNoEdit"
        Me.ladvChoice.Templates.Add(RowTemplate2)
        Me.ladvChoice.Templates.Add(RowTemplate4)
        '
        'frm_Choice
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlChoice)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
