Partial Class frm_Settings
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents dtvSettings As Resco.Controls.DetailView
    Friend WithEvents lblSettingsCaption As System.Windows.Forms.Label
    Friend WithEvents dtvSafeMode As Resco.Controls.DetailView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim dtvlblSafeMode As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim item As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvtxtPass As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvchkSafeMode As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim item1 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvtxtPass1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim item2 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvtxtPassRep As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim item3 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvcbxIdleTime As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim item4 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvcbxDefaultStorage As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim item5 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvchkEnableSound As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim item6 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvcbxFontsize As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Settings))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.dtvSafeMode = New Resco.Controls.DetailView
        Me.dtvSettings = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblSettingsCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlSettings.BackColor = System.Drawing.Color.Transparent
        Me.pnlSettings.Controls.Add(Me.dtvSafeMode)
        Me.pnlSettings.Controls.Add(Me.dtvSettings)
        Me.pnlSettings.Controls.Add(Me.pnlCaption)
        Me.pnlSettings.Size = New System.Drawing.Size(240, 270)
        Me.dtvSafeMode.ForeColor = System.Drawing.SystemColors.ControlText
        dtvlblSafeMode.Enabled = False
        dtvlblSafeMode.Height = 0
        dtvlblSafeMode.ItemBorder = Resco.Controls.ItemBorder.None
        dtvlblSafeMode.Label = "dtvlblSafeMode"
        dtvlblSafeMode.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvlblSafeMode.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlblSafeMode.LabelHeight = 64
        dtvlblSafeMode.MultiLine = True
        dtvlblSafeMode.Name = "dtvlblSafeMode"
        dtvlblSafeMode.Style = CType(1, Byte)
        dtvlblSafeMode.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlblSafeMode.WordWrap = True
        item.Height = 4
        item.ItemBorder = Resco.Controls.ItemBorder.None
        item.Name = "Delimiter01"
        dtvtxtPass.Label = "dtvtxtPass"
        dtvtxtPass.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPass.MaxLength = 16
        dtvtxtPass.Name = "dtvtxtPass"
        dtvtxtPass.PasswordChar = "*"c
        dtvtxtPass.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvSafeMode.Items.Add(dtvlblSafeMode)
        Me.dtvSafeMode.Items.Add(item)
        Me.dtvSafeMode.Items.Add(dtvtxtPass)
        Me.dtvSafeMode.LabelWidth = 80
        Me.dtvSafeMode.Location = New System.Drawing.Point(248, 36)
        Me.dtvSafeMode.Size = New System.Drawing.Size(240, 236)
        Me.dtvSafeMode.Visible = False
        Me.dtvSettings.ForeColor = System.Drawing.SystemColors.ControlText
        dtvchkSafeMode.Checked = True
        dtvchkSafeMode.Label = "dtvchkSafeMode"
        dtvchkSafeMode.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvchkSafeMode.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvchkSafeMode.Name = "dtvchkSafeMode"
        dtvchkSafeMode.QuickChange = True
        dtvchkSafeMode.Text = "dtvchkSafeMode_Text"
        dtvchkSafeMode.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvchkSafeMode.ThreeState = False
        item1.Height = 4
        item1.ItemBorder = Resco.Controls.ItemBorder.None
        item1.Name = "Delimiter01"
        dtvtxtPass1.Label = "dtvtxtPass"
        dtvtxtPass1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtPass1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPass1.MaxLength = 16
        dtvtxtPass1.Name = "dtvtxtPass"
        dtvtxtPass1.PasswordChar = "*"c
        dtvtxtPass1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        item2.Height = 4
        item2.ItemBorder = Resco.Controls.ItemBorder.None
        item2.Name = "Delimiter02"
        dtvtxtPassRep.Label = "dtvtxtPassRep"
        dtvtxtPassRep.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtPassRep.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPassRep.MaxLength = 16
        dtvtxtPassRep.Name = "dtvtxtPassRep"
        dtvtxtPassRep.PasswordChar = "*"c
        dtvtxtPassRep.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        item3.Height = 12
        item3.ItemBorder = Resco.Controls.ItemBorder.None
        dtvcbxIdleTime.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxIdleTime.Label = "dtvcbxIdleTime"
        dtvcbxIdleTime.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxIdleTime.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxIdleTime.Name = "dtvcbxIdleTime"
        dtvcbxIdleTime.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        item4.Height = 12
        item4.ItemBorder = Resco.Controls.ItemBorder.None
        dtvcbxDefaultStorage.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxDefaultStorage.Label = "dtvcbxDefaultStogare"
        dtvcbxDefaultStorage.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxDefaultStorage.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxDefaultStorage.Name = "dtvcbxDefaultStorage"
        dtvcbxDefaultStorage.StringData = New String(-1) {}
        dtvcbxDefaultStorage.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        item5.Height = 12
        item5.ItemBorder = Resco.Controls.ItemBorder.None
        dtvchkEnableSound.Checked = True
        dtvchkEnableSound.Label = "dtvchkEnableSound"
        dtvchkEnableSound.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvchkEnableSound.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvchkEnableSound.Name = "dtvchkEnableSound"
        dtvchkEnableSound.QuickChange = True
        dtvchkEnableSound.Text = "dtvchkEnableSound_Text"
        dtvchkEnableSound.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvchkEnableSound.ThreeState = False
        item6.Height = 12
        item6.ItemBorder = Resco.Controls.ItemBorder.None
        dtvcbxFontsize.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxFontsize.Label = "dtvcbxFontsize"
        dtvcbxFontsize.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxFontsize.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxFontsize.Name = "dtvcbxFontsize"
        dtvcbxFontsize.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvSettings.Items.Add(dtvchkSafeMode)
        Me.dtvSettings.Items.Add(item1)
        Me.dtvSettings.Items.Add(dtvtxtPass1)
        Me.dtvSettings.Items.Add(item2)
        Me.dtvSettings.Items.Add(dtvtxtPassRep)
        Me.dtvSettings.Items.Add(item3)
        Me.dtvSettings.Items.Add(dtvcbxIdleTime)
        Me.dtvSettings.Items.Add(item4)
        Me.dtvSettings.Items.Add(dtvcbxDefaultStorage)
        Me.dtvSettings.Items.Add(item5)
        Me.dtvSettings.Items.Add(dtvchkEnableSound)
        Me.dtvSettings.Items.Add(item6)
        Me.dtvSettings.Items.Add(dtvcbxFontsize)
        Me.dtvSettings.LabelWidth = 80
        Me.dtvSettings.Location = New System.Drawing.Point(0, 36)
        Me.dtvSettings.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblSettingsCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblSettingsCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSettingsCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblSettingsCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblSettingsCaption.Text = "lblSettingsCaption"
        Me.lblSettingsCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 410)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
