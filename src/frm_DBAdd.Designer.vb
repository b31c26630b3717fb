Partial Class frm_DBAdd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlDBAdd As System.Windows.Forms.Panel
    Friend WithEvents lblDBAddCaption As System.Windows.Forms.Label
    Friend WithEvents dtvDBAdd As Resco.Controls.DetailView
    Private Sub InitializeComponent()
        Dim DetailViewItem3 As Resco.Controls.Item
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        DetailViewItem3 = New Resco.Controls.Item
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_DBAdd))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlDBAdd = New System.Windows.Forms.Panel
        Me.dtvDBAdd = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblDBAddCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlDBAdd.BackColor = System.Drawing.Color.Transparent
        Me.pnlDBAdd.Controls.Add(Me.dtvDBAdd)
        Me.pnlDBAdd.Controls.Add(Me.pnlCaption)
        Me.pnlDBAdd.Size = New System.Drawing.Size(240, 270)
        Me.dtvDBAdd.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox2.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox2.Label = "dtvcbxLocation"
        ItemComboBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "dtvcbxLocation"
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        DetailViewItem3.Height = 4
        DetailViewItem3.ItemBorder = Resco.Controls.ItemBorder.none
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "dtvcbxFile"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxFile"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvDBAdd.Items.Add(ItemComboBox2)
        Me.dtvDBAdd.Items.Add(DetailViewItem3)
        Me.dtvDBAdd.Items.Add(ItemComboBox1)
        Me.dtvDBAdd.LabelWidth = 80
        Me.dtvDBAdd.Location = New System.Drawing.Point(0, 36)
        Me.dtvDBAdd.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblDBAddCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblDBAddCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDBAddCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblDBAddCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblDBAddCaption.Text = "lblDBAddCaption"
        Me.lblDBAddCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlDBAdd)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"
    End Sub

End Class
