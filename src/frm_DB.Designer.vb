Option Strict Off
Option Explicit On

Partial Class frm_DB
#Region "Form-Designer-Code"
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlDB As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents dtvDB As Resco.Controls.DetailView
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblDBCaption As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()

        Dim DelimiterName As Resco.Controls.Item
        Dim DelimiterStorage As Resco.Controls.Item
        Dim Delimiter01 As Resco.Controls.Item
        Dim Delimiter02 As Resco.Controls.Item
        Dim dtvchkSafe As Resco.Controls.ItemCheckBox
        Dim dtvcbxStorage As Resco.Controls.ItemComboBox
        Dim dtvtxtName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()
        DelimiterName = New Resco.Controls.Item()
        dtvcbxStorage = New Resco.Controls.ItemComboBox()
        DelimiterStorage = New Resco.Controls.Item()
        dtvchkSafe = New Resco.Controls.ItemCheckBox()
        Delimiter01 = New Resco.Controls.Item()
        Dim dtvtxtPass As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()
        Delimiter02 = New Resco.Controls.Item()
        Dim dtvtxtPassRep As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_DB))
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.tbarMain = New System.Windows.Forms.ToolBar()
        Me.pnlDB = New System.Windows.Forms.Panel()
        Me.dtvDB = New Resco.Controls.DetailView()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblDBCaption = New System.Windows.Forms.Label()
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.pnlDB.BackColor = System.Drawing.Color.Transparent
        Me.pnlDB.Controls.Add(Me.dtvDB)
        Me.pnlDB.Controls.Add(Me.pnlCaption)
        Me.pnlDB.Size = New System.Drawing.Size(240, 270)
        '
        'dtvDB
        '
        Me.dtvDB.ForeColor = System.Drawing.SystemColors.ControlText
        dtvtxtName.Label = "dtvtxtName"
        dtvtxtName.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtName.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtName.MaxLength = 256
        dtvtxtName.Name = "dtvtxtName"
        dtvtxtName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        DelimiterName.Enabled = False
        DelimiterName.Height = 4
        DelimiterName.ItemBorder = Resco.Controls.ItemBorder.None
        dtvcbxStorage.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxStorage.Label = "dtvcbxStorage"
        dtvcbxStorage.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxStorage.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxStorage.Name = "dtvcbxStorage"
        dtvcbxStorage.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        DelimiterStorage.Enabled = False
        DelimiterStorage.Height = 4
        DelimiterStorage.ItemBorder = Resco.Controls.ItemBorder.None
        dtvchkSafe.Checked = True
        dtvchkSafe.Label = "dtvchkSafe"
        dtvchkSafe.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvchkSafe.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvchkSafe.Name = "dtvchkSafe"
        dtvchkSafe.QuickChange = True
        dtvchkSafe.Text = ""
        dtvchkSafe.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvchkSafe.ThreeState = False
        Delimiter01.Enabled = False
        Delimiter01.Height = 4
        Delimiter01.ItemBorder = Resco.Controls.ItemBorder.None
        Delimiter01.Name = "Delimiter01"
        dtvtxtPass.Label = "dtvtxtPass"
        dtvtxtPass.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtPass.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPass.MaxLength = 64
        dtvtxtPass.Name = "dtvtxtPass"
        dtvtxtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvtxtPass.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Delimiter02.Enabled = False
        Delimiter02.Height = 4
        Delimiter02.ItemBorder = Resco.Controls.ItemBorder.None
        Delimiter02.Name = "Delimiter02"
        dtvtxtPassRep.Label = "dtvtxtPassRep"
        dtvtxtPassRep.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtPassRep.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPassRep.MaxLength = 64
        dtvtxtPassRep.Name = "dtvtxtPassRep"
        dtvtxtPassRep.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvtxtPassRep.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvDB.Items.Add(dtvtxtName)
        Me.dtvDB.Items.Add(DelimiterName)
        Me.dtvDB.Items.Add(dtvcbxStorage)
        Me.dtvDB.Items.Add(DelimiterStorage)
        Me.dtvDB.Items.Add(dtvchkSafe)
        Me.dtvDB.Items.Add(Delimiter01)
        Me.dtvDB.Items.Add(dtvtxtPass)
        Me.dtvDB.Items.Add(Delimiter02)
        Me.dtvDB.Items.Add(dtvtxtPassRep)
        Me.dtvDB.LabelWidth = 80
        Me.dtvDB.Location = New System.Drawing.Point(0, 36)
        Me.dtvDB.Size = New System.Drawing.Size(240, 96)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblDBCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblDBCaption
        '
        Me.lblDBCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDBCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblDBCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblDBCaption.Text = "lblDBCaption"
        Me.lblDBCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_DB
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlDB)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region
End Class
