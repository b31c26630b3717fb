Partial Class frm_Cards
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlCards As System.Windows.Forms.Panel
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCardsCaption As System.Windows.Forms.Label
    Friend WithEvents dtvCards As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemLink1 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim Item1 As Resco.Controls.Item = New Resco.Controls.Item
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Cards))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlCards = New System.Windows.Forms.Panel
        Me.dtvCards = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblCardsCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlCards
        '
        Me.pnlCards.BackColor = System.Drawing.Color.Transparent
        Me.pnlCards.Controls.Add(Me.dtvCards)
        Me.pnlCards.Controls.Add(Me.pnlCaption)
        Me.pnlCards.Size = New System.Drawing.Size(240, 270)
        '
        'dtvCards
        '
        Me.dtvCards.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Label = "dtvtxtName"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 64
        ItemTextBox1.Name = "dtvtxtName"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.Label = "dtvlnkIcon"
        ItemLink1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.Name = "dtvlnkIcon"
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "dtvcbxFields"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxFields"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item1.Enabled = False
        Item1.Height = 4
        Item1.ItemBorder = Resco.Controls.ItemBorder.None
        Item1.Name = "Delimiter00"
        Me.dtvCards.Items.Add(ItemTextBox1)
        Me.dtvCards.Items.Add(ItemLink1)
        Me.dtvCards.Items.Add(ItemComboBox1)
        Me.dtvCards.Items.Add(Item1)
        Me.dtvCards.LabelWidth = 84
        Me.dtvCards.Location = New System.Drawing.Point(0, 36)
        Me.dtvCards.SeparatorWidth = 4
        Me.dtvCards.Size = New System.Drawing.Size(240, 152)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCardsCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblCardsCaption
        '
        Me.lblCardsCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCardsCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblCardsCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblCardsCaption.Text = "lblCardsCaption"
        Me.lblCardsCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_Cards
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlCards)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
