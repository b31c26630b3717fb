Partial Class frm_File
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents dtvFile As Resco.Controls.DetailView
    Friend WithEvents lblFileCaption As System.Windows.Forms.Label
    Friend WithEvents pnlFile As System.Windows.Forms.Panel
    Friend WithEvents pgbRecord As OpenNETCF.Windows.Forms.ProgressBarEx
    Friend WithEvents dlgFile As System.Windows.Forms.OpenFileDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim ItemComboBox00 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim Item00 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemLink00 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim Item01 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemTextBox00 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox01 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_File))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlFile = New System.Windows.Forms.Panel
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblFileCaption = New System.Windows.Forms.Label
        Me.pgbRecord = New OpenNETCF.Windows.Forms.ProgressBarEx
        Me.dtvFile = New Resco.Controls.DetailView
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.dlgFile = New System.Windows.Forms.OpenFileDialog
        Me.pnlFile.BackColor = System.Drawing.Color.Transparent
        Me.pnlFile.Controls.Add(Me.pnlCaption)
        Me.pnlFile.Controls.Add(Me.pgbRecord)
        Me.pnlFile.Controls.Add(Me.dtvFile)
        Me.pnlFile.Size = New System.Drawing.Size(240, 270)
        Me.pnlCaption.Controls.Add(Me.lblFileCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblFileCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblFileCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblFileCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblFileCaption.Text = "lblFileCaption"
        Me.lblFileCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.pgbRecord.BackColor = System.Drawing.SystemColors.Control
        Me.pgbRecord.BarColor = System.Drawing.SystemColors.Highlight
        Me.pgbRecord.BarGradientColor = System.Drawing.Color.White
        Me.pgbRecord.BorderColor = System.Drawing.Color.Black
        Me.pgbRecord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pgbRecord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pgbRecord.GradiantDrawmode = OpenNETCF.Windows.Forms.GradiantDrawMode.Horizontal
        Me.pgbRecord.Location = New System.Drawing.Point(7, 78)
        Me.pgbRecord.Maximum = 60
        Me.pgbRecord.Minimum = 0
        Me.pgbRecord.ProgressBarExStyle = OpenNETCF.Windows.Forms.ProgressBarExStyle.Stripes
        Me.pgbRecord.ShowPercentValueText = False
        Me.pgbRecord.ShowValueText = False
        Me.pgbRecord.Size = New System.Drawing.Size(226, 18)
        Me.pgbRecord.Step = 60
        Me.pgbRecord.Text = "1,666667%"
        Me.pgbRecord.Value = 1
        Me.pgbRecord.Visible = False
        Me.dtvFile.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox00.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox00.Label = "dtvcbxType"
        ItemComboBox00.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox00.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox00.Name = "dtvcbxType"
        ItemComboBox00.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item00.Height = 0
        Item00.ItemBorder = Resco.Controls.ItemBorder.None
        Item00.LabelHeight = 8
        Item00.Name = "Delimiter00"
        Item00.Style = Resco.Controls.RescoItemStyle.Empty
        ItemLink00.Label = "dtvlnkAction"
        ItemLink00.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink00.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink00.Name = "dtvlnkAction"
        ItemLink00.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item01.Height = 0
        Item01.ItemBorder = Resco.Controls.ItemBorder.None
        Item01.LabelHeight = 8
        Item01.Name = "Delimiter01"
        Item01.Style = Resco.Controls.RescoItemStyle.Empty
        ItemTextBox00.Label = "dtvtxtName"
        ItemTextBox00.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox00.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox00.MaxLength = 255
        ItemTextBox00.Name = "dtvtxtName"
        ItemTextBox00.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox01.Height = 48
        ItemTextBox01.Label = "dtvtxtDescription"
        ItemTextBox01.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox01.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox01.MultiLine = True
        ItemTextBox01.Name = "dtvtxtDescription"
        ItemTextBox01.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        ItemTextBox01.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox01.WordWrap = True
        Me.dtvFile.Items.Add(ItemComboBox00)
        Me.dtvFile.Items.Add(Item00)
        Me.dtvFile.Items.Add(ItemLink00)
        Me.dtvFile.Items.Add(Item01)
        Me.dtvFile.Items.Add(ItemTextBox00)
        Me.dtvFile.Items.Add(ItemTextBox01)
        Me.dtvFile.LabelWidth = 84
        Me.dtvFile.Location = New System.Drawing.Point(0, 36)
        Me.dtvFile.SeparatorWidth = 4
        Me.dtvFile.Size = New System.Drawing.Size(240, 152)
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlFile)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
