Option Strict Off
Option Explicit On

Partial Class frm_CardImEx
	Inherits System.Windows.Forms.Form
	Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
	Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlCardImEx As System.Windows.Forms.Panel
    Friend WithEvents dtvCardImEx As Resco.Controls.DetailView
    Friend WithEvents lblCardImExCaption As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden.
    'Nicht mit dem Code-Editor bearbeiten.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim dtvitm_Action As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox()
        Dim dtvitm_SpacingAction As Resco.Controls.Item = New Resco.Controls.Item()
        Dim dtvitm_Location As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox()
        Dim dtvitm_SpacingLocation As Resco.Controls.Item = New Resco.Controls.Item()
        Dim dtvitm_File As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox()
        Dim dtvitm_FileName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_CardImEx))
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.tbarMain = New System.Windows.Forms.ToolBar()
        Me.pnlCardImEx = New System.Windows.Forms.Panel()
        Me.dtvCardImEx = New Resco.Controls.DetailView()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblCardImExCaption = New System.Windows.Forms.Label()
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.pnlCardImEx.BackColor = System.Drawing.Color.Transparent
        Me.pnlCardImEx.Controls.Add(Me.dtvCardImEx)
        Me.pnlCardImEx.Controls.Add(Me.pnlCaption)
        Me.pnlCardImEx.Size = New System.Drawing.Size(240, 270)
        Me.dtvCardImEx.ForeColor = System.Drawing.SystemColors.ControlText
        dtvitm_Action.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvitm_Action.Label = "dtvcbxAction"
        dtvitm_Action.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_Action.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Action.Name = "dtvcbxAction"
        dtvitm_Action.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_SpacingAction.Height = 12
        dtvitm_SpacingAction.ItemBorder = Resco.Controls.ItemBorder.None
        dtvitm_Location.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvitm_Location.Label = "dtvcbxLocation"
        dtvitm_Location.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvitm_Location.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_Location.Name = "dtvcbxLocation"
        dtvitm_Location.StringData = New String(-1) {}
        dtvitm_Location.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvitm_SpacingLocation.Height = 4
        dtvitm_SpacingLocation.ItemBorder = Resco.Controls.ItemBorder.None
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
        Me.dtvCardImEx.Items.Add(dtvitm_Action)
        Me.dtvCardImEx.Items.Add(dtvitm_SpacingAction)
        Me.dtvCardImEx.Items.Add(dtvitm_Location)
        Me.dtvCardImEx.Items.Add(dtvitm_SpacingLocation)
        Me.dtvCardImEx.Items.Add(dtvitm_File)
        Me.dtvCardImEx.Items.Add(dtvitm_FileName)
        Me.dtvCardImEx.LabelWidth = 80
        Me.dtvCardImEx.Location = New System.Drawing.Point(0, 36)
        Me.dtvCardImEx.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblCardImExCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblCardImExCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCardImExCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblCardImExCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblCardImExCaption.Text = "lblCardImExCaption"
        Me.lblCardImExCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlCardImEx)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
