Partial Class frm_Lock
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblLockCaption As System.Windows.Forms.Label
    Friend WithEvents pnlLock As System.Windows.Forms.Panel
    Friend WithEvents dtvLock As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim Item1 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Lock))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlLock = New System.Windows.Forms.Panel
        Me.dtvLock = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblLockCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlLock
        '
        Me.pnlLock.BackColor = System.Drawing.Color.Transparent
        Me.pnlLock.Controls.Add(Me.dtvLock)
        Me.pnlLock.Controls.Add(Me.pnlCaption)
        Me.pnlLock.Size = New System.Drawing.Size(240, 270)
        '
        'dtvLock
        '
        Me.dtvLock.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Enabled = False
        ItemTextBox1.Label = "dtvtxtDatabase"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.Name = "dtvtxtDatabase"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item1.Height = 4
        Item1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox2.Label = "dtvtxtPassword"
        ItemTextBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MaxLength = 64
        ItemTextBox2.Name = "dtvtxtPassword"
        ItemTextBox2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvLock.Items.Add(ItemTextBox1)
        Me.dtvLock.Items.Add(Item1)
        Me.dtvLock.Items.Add(ItemTextBox2)
        Me.dtvLock.LabelWidth = 84
        Me.dtvLock.Location = New System.Drawing.Point(0, 36)
        Me.dtvLock.SeparatorWidth = 4
        Me.dtvLock.Size = New System.Drawing.Size(240, 152)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblLockCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblLockCaption
        '
        Me.lblLockCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblLockCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblLockCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblLockCaption.Text = "lblLockCaption"
        Me.lblLockCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_Lock
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlLock)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
