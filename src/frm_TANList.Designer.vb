Partial Class frm_TANList
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlTANList As System.Windows.Forms.Panel
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblTANListCaption As System.Windows.Forms.Label
    Friend WithEvents dtvTANList As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim Item1 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemCheckBox1 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim Item2 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemLink1 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_TANList))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlTANList = New System.Windows.Forms.Panel
        Me.dtvTANList = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblTANListCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlTANList
        '
        Me.pnlTANList.BackColor = System.Drawing.Color.Transparent
        Me.pnlTANList.Controls.Add(Me.dtvTANList)
        Me.pnlTANList.Controls.Add(Me.pnlCaption)
        Me.pnlTANList.Size = New System.Drawing.Size(240, 270)
        '
        'dtvTANList
        '
        Me.dtvTANList.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Label = "dtvtxtName"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 255
        ItemTextBox1.Name = "dtvtxtName"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.Label = "dtvtxtListID"
        ItemTextBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MaxLength = 64
        ItemTextBox2.Name = "dtvtxtListID"
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.Label = "dtvtxtAccount"
        ItemTextBox3.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.MaxLength = 255
        ItemTextBox3.Name = "dtvtxtAccount"
        ItemTextBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item1.Enabled = False
        Item1.Height = 4
        Item1.ItemBorder = Resco.Controls.ItemBorder.None
        Item1.Name = "Delimiter00"
        ItemCheckBox1.Checked = False
        ItemCheckBox1.Label = "dtvchkiTAN"
        ItemCheckBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemCheckBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox1.Name = "dtvchkiTAN"
        ItemCheckBox1.QuickChange = True
        ItemCheckBox1.Text = ""
        ItemCheckBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox1.ThreeState = False
        Item2.Enabled = False
        Item2.Height = 4
        Item2.ItemBorder = Resco.Controls.ItemBorder.None
        Item2.Name = "Delimiter01"
        ItemLink1.Label = "dtvlnkTANs"
        ItemLink1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.Name = "dtvlnkTANs"
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvTANList.Items.Add(ItemTextBox1)
        Me.dtvTANList.Items.Add(ItemTextBox2)
        Me.dtvTANList.Items.Add(ItemTextBox3)
        Me.dtvTANList.Items.Add(Item1)
        Me.dtvTANList.Items.Add(ItemCheckBox1)
        Me.dtvTANList.Items.Add(Item2)
        Me.dtvTANList.Items.Add(ItemLink1)
        Me.dtvTANList.LabelWidth = 84
        Me.dtvTANList.Location = New System.Drawing.Point(0, 36)
        Me.dtvTANList.SeparatorWidth = 4
        Me.dtvTANList.Size = New System.Drawing.Size(240, 152)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblTANListCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblTANListCaption
        '
        Me.lblTANListCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTANListCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblTANListCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblTANListCaption.Text = "lblTANListCaption"
        Me.lblTANListCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_TANList
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlTANList)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
