Partial Public Class frm_Item
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents dtvItem As Resco.Controls.DetailView
    Friend WithEvents pnlItem As System.Windows.Forms.Panel
    Friend WithEvents lblItemCaption As System.Windows.Forms.Label
    Friend WithEvents mnuCtx As System.Windows.Forms.ContextMenu
    Friend WithEvents mitCut As System.Windows.Forms.MenuItem
    Friend WithEvents mitCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mitPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mitPWGen As System.Windows.Forms.MenuItem
    Friend WithEvents mitSelectAll As System.Windows.Forms.MenuItem

    Private Sub InitializeComponent()

        ' Required for Windows Form Designer support
        Dim dtvlnkCategory As New Resco.Controls.ItemLink()
        Dim dtvlnkCard As New Resco.Controls.ItemLink()
        Dim ItemSpacer As New Resco.Controls.Item
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Item))

        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.tbarMain = New System.Windows.Forms.ToolBar()
        Me.pnlItem = New System.Windows.Forms.Panel()
        Me.dtvItem = New Resco.Controls.DetailView()
        Me.mnuCtx = New System.Windows.Forms.ContextMenu()
        Me.mitCopy = New System.Windows.Forms.MenuItem()
        Me.mitCut = New System.Windows.Forms.MenuItem()
        Me.mitPaste = New System.Windows.Forms.MenuItem()
        Me.mitPWGen = New System.Windows.Forms.MenuItem()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblItemCaption = New System.Windows.Forms.Label()
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.mitSelectAll = New System.Windows.Forms.MenuItem()
        Me.pnlItem.BackColor = System.Drawing.Color.Transparent
        Me.pnlItem.Controls.Add(Me.dtvItem)
        Me.pnlItem.Controls.Add(Me.pnlCaption)
        Me.pnlItem.Size = New System.Drawing.Size(240, 270)
        Me.dtvItem.ContextMenu = Me.mnuCtx
        Me.dtvItem.ForeColor = System.Drawing.SystemColors.ControlText
        dtvlnkCategory.Label = "dtvlnkCategory"
        dtvlnkCategory.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvlnkCategory.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlnkCategory.Name = "dtvlnkCategory"
        dtvlnkCategory.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlnkCard.Label = "dtvlnkCard"
        dtvlnkCard.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvlnkCard.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlnkCard.Name = "dtvlnkCard"
        dtvlnkCard.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemSpacer.Height = 8
        ItemSpacer.ItemBorder = Resco.Controls.ItemBorder.None
        Me.dtvItem.Items.Add(dtvlnkCategory)
        Me.dtvItem.Items.Add(dtvlnkCard)
        Me.dtvItem.Items.Add(ItemSpacer)
        Me.dtvItem.LabelWidth = 90
        Me.dtvItem.Location = New System.Drawing.Point(0, 36)
        Me.dtvItem.SeparatorWidth = 1
        Me.dtvItem.Size = New System.Drawing.Size(240, 152)
        Me.mnuCtx.MenuItems.Add(Me.mitCopy)
        Me.mnuCtx.MenuItems.Add(Me.mitCut)
        Me.mnuCtx.MenuItems.Add(Me.mitPaste)
        Me.mnuCtx.MenuItems.Add(Me.mitSelectAll)
        Me.mnuCtx.MenuItems.Add(Me.mitPWGen)
        Me.mitCopy.Text = "mitCopy"
        Me.mitCut.Text = "mitCut"
        Me.mitPaste.Text = "mitPaste"
        Me.mitPWGen.Enabled = False
        Me.mitPWGen.Text = "mitPWGen"
        Me.pnlCaption.Controls.Add(Me.lblItemCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblItemCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblItemCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblItemCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblItemCaption.Text = "lblItemCaption"
        Me.lblItemCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.mitSelectAll.Text = "mitSelectAll"
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlItem)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
