Partial Class frm_PWGen
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblPWGenCaption As System.Windows.Forms.Label
    Friend WithEvents pnlPWGen As System.Windows.Forms.Panel
    Friend WithEvents dtvPWGen As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim Item1 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemLink1 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim ItemLink2 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_PWGen))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlPWGen = New System.Windows.Forms.Panel
        Me.dtvPWGen = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblPWGenCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlPWGen
        '
        Me.pnlPWGen.BackColor = System.Drawing.Color.Transparent
        Me.pnlPWGen.Controls.Add(Me.dtvPWGen)
        Me.pnlPWGen.Controls.Add(Me.pnlCaption)
        Me.pnlPWGen.Size = New System.Drawing.Size(240, 270)
        '
        'dtvPWGen
        '
        Me.dtvPWGen.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "dtvcbxType"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxType"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox2.Label = "dtvcbxLength"
        ItemComboBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "dtvcbxLength"
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item1.Height = 8
        Item1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox1.Label = "dtvtxtPassword"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 255
        ItemTextBox1.Name = "dtvtxtPassword"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        ItemLink1.ButtonLike = True
        ItemLink1.Height = 20
        ItemLink1.LabelHeight = 8
        ItemLink1.Name = "dtvlnkGenerate"
        ItemLink1.Style = Resco.Controls.RescoItemStyle.Link
        ItemLink1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink2.ButtonLike = True
        ItemLink2.Height = 20
        ItemLink2.LabelHeight = 8
        ItemLink2.Name = "dtvlnkCopy"
        ItemLink2.Style = Resco.Controls.RescoItemStyle.Link
        ItemLink2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ItemLink2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvPWGen.Items.Add(ItemComboBox1)
        Me.dtvPWGen.Items.Add(ItemComboBox2)
        Me.dtvPWGen.Items.Add(Item1)
        Me.dtvPWGen.Items.Add(ItemTextBox1)
        Me.dtvPWGen.Items.Add(ItemLink1)
        Me.dtvPWGen.Items.Add(ItemLink2)
        Me.dtvPWGen.LabelWidth = 84
        Me.dtvPWGen.Location = New System.Drawing.Point(0, 36)
        Me.dtvPWGen.SeparatorWidth = 4
        Me.dtvPWGen.Size = New System.Drawing.Size(240, 152)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblPWGenCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblPWGenCaption
        '
        Me.lblPWGenCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblPWGenCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblPWGenCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblPWGenCaption.Text = "lblPWGenCaption"
        Me.lblPWGenCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_PWGen
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlPWGen)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
