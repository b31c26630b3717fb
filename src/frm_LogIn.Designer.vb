Partial Public Class frm_LogIn
    Inherits System.Windows.Forms.Form

    'Die Dispose-Methode überschreibt Dispose() zum Bereinigen
    'der Komponentenliste.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'HINWEIS: Die folgende Prozedur wird vom Windows Form-Designer benötigt.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mitDatabase As System.Windows.Forms.MenuItem
    Friend WithEvents mitProgram As System.Windows.Forms.MenuItem
    Friend WithEvents mitExtras As System.Windows.Forms.MenuItem
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlLogIn As System.Windows.Forms.Panel
    Friend WithEvents advL_MenuSys As Resco.Controls.AdvancedList
    Friend WithEvents limgLarge As System.Windows.Forms.ImageList
    Friend WithEvents limgSmall As System.Windows.Forms.ImageList
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents cmdAddDB As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdSelectDB As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdLogIn As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents dtvLogIn As Resco.Controls.DetailView
    Friend WithEvents lblLogInHeader As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden.  
    'Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_LogIn))
        Dim ItemTextBox5 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim Item3 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Me.limgLarge = New System.Windows.Forms.ImageList
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mitDatabase = New System.Windows.Forms.MenuItem
        Me.mitProgram = New System.Windows.Forms.MenuItem
        Me.mitExtras = New System.Windows.Forms.MenuItem
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlLogIn = New System.Windows.Forms.Panel
        Me.cmdLogIn = New OpenNETCF.Windows.Forms.ButtonEx
        Me.dtvLogIn = New Resco.Controls.DetailView
        Me.pnlHeader = New System.Windows.Forms.Panel
        Me.lblLogInHeader = New System.Windows.Forms.Label
        Me.pnlMenu = New System.Windows.Forms.Panel
        Me.cmdAddDB = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdSelectDB = New OpenNETCF.Windows.Forms.ButtonEx
        Me.advL_MenuSys = New Resco.Controls.AdvancedList
        Me.limgSmall = New System.Windows.Forms.ImageList
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.limgLarge.ImageSize = New System.Drawing.Size(24, 24)
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mitDatabase)
        Me.mnuMain.MenuItems.Add(Me.mitProgram)
        Me.mnuMain.MenuItems.Add(Me.mitExtras)
        '
        'mitDatabase
        '
        Me.mitDatabase.Text = "mitDatabase"
        '
        'mitProgram
        '
        Me.mitProgram.Text = "mitProgram"
        '
        'mitExtras
        '
        Me.mitExtras.Text = "mitExtras"
        '
        'pnlLogIn
        '
        Me.pnlLogIn.Controls.Add(Me.cmdLogIn)
        Me.pnlLogIn.Controls.Add(Me.dtvLogIn)
        Me.pnlLogIn.Controls.Add(Me.pnlHeader)
        Me.pnlLogIn.Controls.Add(Me.pnlMenu)
        Me.pnlLogIn.Size = New System.Drawing.Size(240, 272)
        '
        'cmdLogIn
        '
        Me.cmdLogIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdLogIn.Enabled = False
        Me.cmdLogIn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdLogIn.Location = New System.Drawing.Point(124, 112)
        Me.cmdLogIn.Size = New System.Drawing.Size(112, 24)
        Me.cmdLogIn.Text = "cmdLogIn"
        '
        'dtvLogIn
        '
        Me.dtvLogIn.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox5.Enabled = False
        ItemTextBox5.Height = 8
        ItemTextBox5.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox1.Enabled = False
        ItemTextBox1.Label = "dtvtxtDatabase"
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.Name = "dtvtxtDatabase"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item3.Height = 4
        Item3.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox2.Label = "dtvtxtPassword"
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MaxLength = 64
        ItemTextBox2.Name = "dtvtxtPassword"
        ItemTextBox2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvLogIn.Items.Add(ItemTextBox5)
        Me.dtvLogIn.Items.Add(ItemTextBox1)
        Me.dtvLogIn.Items.Add(Item3)
        Me.dtvLogIn.Items.Add(ItemTextBox2)
        Me.dtvLogIn.LabelWidth = 66
        Me.dtvLogIn.Location = New System.Drawing.Point(0, 54)
        Me.dtvLogIn.SeparatorWidth = 4
        Me.dtvLogIn.Size = New System.Drawing.Size(240, 50)
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.lblLogInHeader)
        Me.pnlHeader.Location = New System.Drawing.Point(0, 36)
        Me.pnlHeader.Size = New System.Drawing.Size(240, 18)
        '
        'lblLogInHeader
        '
        Me.lblLogInHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblLogInHeader.Location = New System.Drawing.Point(0, 2)
        Me.lblLogInHeader.Size = New System.Drawing.Size(240, 18)
        Me.lblLogInHeader.Text = "lblLogInHeader"
        Me.lblLogInHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlMenu
        '
        Me.pnlMenu.Controls.Add(Me.cmdAddDB)
        Me.pnlMenu.Controls.Add(Me.cmdSelectDB)
        Me.pnlMenu.Location = New System.Drawing.Point(0, 2)
        Me.pnlMenu.Size = New System.Drawing.Size(240, 32)
        '
        'cmdAddDB
        '
        Me.cmdAddDB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdAddDB.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdAddDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAddDB.Location = New System.Drawing.Point(124, 4)
        Me.cmdAddDB.Size = New System.Drawing.Size(112, 24)
        Me.cmdAddDB.Text = "cmdAddDB"
        '
        'cmdSelectDB
        '
        Me.cmdSelectDB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdSelectDB.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdSelectDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdSelectDB.Location = New System.Drawing.Point(4, 4)
        Me.cmdSelectDB.Size = New System.Drawing.Size(112, 24)
        Me.cmdSelectDB.Text = "cmdSelectDB"
        '
        'advL_MenuSys
        '
        Me.advL_MenuSys.GridColor = System.Drawing.Color.LightSlateGray
        Me.advL_MenuSys.Location = New System.Drawing.Point(40, 328)
        Me.advL_MenuSys.ScrollbarWidth = 1
        Me.advL_MenuSys.SelectionMode = Resco.Controls.SelectionMode.OneRow
        Me.advL_MenuSys.Size = New System.Drawing.Size(124, 48)
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Border = Resco.Controls.BorderType.Single
        ImageCell2.Bounds = New System.Drawing.Rectangle(3, 3, 24, 24)
        ImageCell2.CellSource.ColumnIndex = 0
        ImageCell2.ImageList = Me.limgLarge
        ImageCell2.Name = "imgCell"
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(32, 8, -1, 20)
        TextCell2.Name = "txtCell"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate2.CellTemplates.Add(ImageCell2)
        RowTemplate2.CellTemplates.Add(TextCell2)
        RowTemplate2.Height = 30
        RowTemplate2.Name = "systemMenu"
        Me.advL_MenuSys.Templates.Add(RowTemplate2)
        Me.advL_MenuSys.Visible = False
        '
        'limgSmall
        '
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource21"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource22"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource23"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource24"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource25"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource26"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource27"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource28"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource29"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource30"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource31"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource32"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource33"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource34"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource35"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource36"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource37"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource38"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource39"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource40"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource41"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource42"), System.Drawing.Image))
        Me.limgSmall.Images.Add(CType(resources.GetObject("resource43"), System.Drawing.Image))
        Me.limgSmall.ImageSize = New System.Drawing.Size(16, 16)
        '
        'frm_LogIn
        '
        Me.ClientSize = New System.Drawing.Size(546, 433)
        Me.Controls.Add(Me.advL_MenuSys)
        Me.Controls.Add(Me.pnlLogIn)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
