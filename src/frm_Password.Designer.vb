Partial Class frm_Password
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents dtvPassword As Resco.Controls.DetailView
    Friend WithEvents lblPasswordCaption As System.Windows.Forms.Label
    Friend WithEvents pnlPassword As System.Windows.Forms.Panel

    'Windows Form Designer description
    'It can be modified with the Windows Form Designer.  
    'Do not modify it with the code editor.
    Private Sub InitializeComponent()
        Dim Delimiter_00 As Resco.Controls.Item
        Dim itxt_DetailView00 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Delimiter_00 = New Resco.Controls.Item
        Dim itxt_DetailView01 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim itxt_DetailView02 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Password))

        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlPassword = New System.Windows.Forms.Panel
        Me.dtvPassword = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblPasswordCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlPassword.BackColor = System.Drawing.Color.Transparent
        Me.pnlPassword.Controls.Add(Me.dtvPassword)
        Me.pnlPassword.Controls.Add(Me.pnlCaption)
        Me.pnlPassword.Size = New System.Drawing.Size(240, 270)
        Me.dtvPassword.ForeColor = System.Drawing.SystemColors.ControlText
        itxt_DetailView00.Label = "dtvtxtOld"
        itxt_DetailView00.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        itxt_DetailView00.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        itxt_DetailView00.MaxLength = 128
        itxt_DetailView00.Name = "dtvtxtOld"
        itxt_DetailView00.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        itxt_DetailView00.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Delimiter_00.Height = 0
        Delimiter_00.ItemBorder = Resco.Controls.ItemBorder.None
        Delimiter_00.LabelHeight = 8
        Delimiter_00.Name = "Delimiter00"
        Delimiter_00.Style = Resco.Controls.RescoItemStyle.Separator
        itxt_DetailView01.Label = "dtvtxtNew"
        itxt_DetailView01.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        itxt_DetailView01.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        itxt_DetailView01.MaxLength = 128
        itxt_DetailView01.Name = "dtvtxtNew"
        itxt_DetailView01.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        itxt_DetailView01.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        itxt_DetailView01.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        itxt_DetailView02.Label = "dtvtxtNew2"
        itxt_DetailView02.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        itxt_DetailView02.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        itxt_DetailView02.MaxLength = 128
        itxt_DetailView02.Name = "dtvtxtNew2"
        itxt_DetailView02.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        itxt_DetailView02.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvPassword.Items.Add(itxt_DetailView00)
        Me.dtvPassword.Items.Add(Delimiter_00)
        Me.dtvPassword.Items.Add(itxt_DetailView01)
        Me.dtvPassword.Items.Add(itxt_DetailView02)
        Me.dtvPassword.LabelWidth = 98
        Me.dtvPassword.Location = New System.Drawing.Point(0, 36)
        Me.dtvPassword.SeparatorWidth = 4
        Me.dtvPassword.Size = New System.Drawing.Size(240, 152)
        Me.pnlCaption.Controls.Add(Me.lblPasswordCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblPasswordCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblPasswordCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblPasswordCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblPasswordCaption.Text = "lblPasswordCaption"
        Me.lblPasswordCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlPassword)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
