Partial Class frm_Category
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblCategoryCaption As System.Windows.Forms.Label
    Friend WithEvents pnlCategory As System.Windows.Forms.Panel
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents dtvCategory As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim ItemLink1 As Resco.Controls.ItemLink
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemLink1 = New Resco.Controls.ItemLink
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Category))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlCategory = New System.Windows.Forms.Panel
        Me.dtvCategory = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblCategoryCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlCategory
        '
        Me.pnlCategory.BackColor = System.Drawing.Color.Transparent
        Me.pnlCategory.Controls.Add(Me.dtvCategory)
        Me.pnlCategory.Controls.Add(Me.pnlCaption)
        Me.pnlCategory.Size = New System.Drawing.Size(240, 270)
        '
        'dtvCategory
        '
        Me.dtvCategory.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Label = "dtvtxtName"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 128
        ItemTextBox1.Name = "dtvtxtName"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.Height = 48
        ItemTextBox2.Label = "dtvtxtDescription"
        ItemTextBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MaxLength = 255
        ItemTextBox2.MultiLine = True
        ItemTextBox2.Name = "dtvtxtDescription"
        ItemTextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.WordWrap = True
        ItemLink1.Label = "dtvlnkCard"
        ItemLink1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.Name = "dtvlnkCard"
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvCategory.Items.Add(ItemTextBox1)
        Me.dtvCategory.Items.Add(ItemTextBox2)
        Me.dtvCategory.Items.Add(ItemLink1)
        Me.dtvCategory.LabelWidth = 84
        Me.dtvCategory.Location = New System.Drawing.Point(0, 36)
        Me.dtvCategory.SeparatorWidth = 4
        Me.dtvCategory.Size = New System.Drawing.Size(240, 152)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblCategoryCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblCategoryCaption
        '
        Me.lblCategoryCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCategoryCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblCategoryCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblCategoryCaption.Text = "lblCategoryCaption"
        Me.lblCategoryCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_Category
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlCategory)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
