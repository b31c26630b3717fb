Partial Class frm_Maintenance
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblMaintenanceCaption As System.Windows.Forms.Label
    Friend WithEvents pnlMaintenance As System.Windows.Forms.Panel
    Friend WithEvents dtvMaintenance As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim dtvitm_Action As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvitm_Database As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvitm_Password As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvitm_Location As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvitm_File As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvitm_FileName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Maintenance))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlMaintenance = New System.Windows.Forms.Panel
        Me.dtvMaintenance = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblMaintenanceCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlMaintenance
        '
        Me.pnlMaintenance.BackColor = System.Drawing.Color.Transparent
        Me.pnlMaintenance.Controls.Add(Me.dtvMaintenance)
        Me.pnlMaintenance.Controls.Add(Me.pnlCaption)
        Me.pnlMaintenance.Size = New System.Drawing.Size(240, 270)
        '
        'dtvMaintenance
        '
        Me.dtvMaintenance.ForeColor = System.Drawing.SystemColors.ControlText
        dtvitm_Action.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvitm_Action.Label = "dtvcbxAction"
        dtvitm_Action.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_Action.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Action.Name = "dtvcbxAction"
        dtvitm_Action.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Database.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvitm_Database.Label = "dtvcbxDatabase"
        dtvitm_Database.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_Database.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Database.Name = "dtvcbxDatabase"
        dtvitm_Database.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Password.Label = "dtvtxtPassword"
        dtvitm_Password.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_Password.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Password.MaxLength = 64
        dtvitm_Password.Name = "dtvtxtPassword"
        dtvitm_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvitm_Password.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Location.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvitm_Location.Label = "dtvcbxLocation"
        dtvitm_Location.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_Location.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Location.Name = "dtvcbxLocation"
        dtvitm_Location.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_File.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvitm_File.Label = "dtvcbxFile"
        dtvitm_File.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_File.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_File.Name = "dtvcbxFile"
        dtvitm_File.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_FileName.Label = "dtvtxtFileName"
        dtvitm_FileName.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_FileName.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_FileName.MaxLength = 128
        dtvitm_FileName.Name = "dtvtxtFileName"
        dtvitm_FileName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvMaintenance.Items.Add(dtvitm_Action)
        Me.dtvMaintenance.Items.Add(dtvitm_Database)
        Me.dtvMaintenance.Items.Add(dtvitm_Password)
        Me.dtvMaintenance.Items.Add(dtvitm_Location)
        Me.dtvMaintenance.Items.Add(dtvitm_File)
        Me.dtvMaintenance.Items.Add(dtvitm_FileName)
        Me.dtvMaintenance.LabelWidth = 84
        Me.dtvMaintenance.Location = New System.Drawing.Point(0, 36)
        Me.dtvMaintenance.SeparatorWidth = 4
        Me.dtvMaintenance.Size = New System.Drawing.Size(240, 152)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblMaintenanceCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblMaintenanceCaption
        '
        Me.lblMaintenanceCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblMaintenanceCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblMaintenanceCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblMaintenanceCaption.Text = "lblMaintenanceCaption"
        Me.lblMaintenanceCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_Maintenance
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlMaintenance)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
