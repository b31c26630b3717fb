Imports Microsoft.WindowsCE.Forms

Partial Public Class frm_Icons
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlIcons As System.Windows.Forms.Panel
    Friend WithEvents lblIconsCaption As System.Windows.Forms.Label
    Friend WithEvents lbxIcons As OpenNETCF.Windows.Forms.ListBoxEx
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Icons))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlIcons = New System.Windows.Forms.Panel
        Me.pnlLine = New System.Windows.Forms.Panel
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblIconsCaption = New System.Windows.Forms.Label
        Me.lbxIcons = New OpenNETCF.Windows.Forms.ListBoxEx
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlIcons.BackColor = System.Drawing.Color.Transparent
        Me.pnlIcons.Controls.Add(Me.pnlLine)
        Me.pnlIcons.Controls.Add(Me.pnlCaption)
        Me.pnlIcons.Controls.Add(Me.lbxIcons)
        Me.pnlIcons.Size = New System.Drawing.Size(240, 268)
        Me.pnlLine.Location = New System.Drawing.Point(0, 36)
        Me.pnlLine.Size = New System.Drawing.Size(240, 1)
        Me.pnlCaption.Controls.Add(Me.lblIconsCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblIconsCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblIconsCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblIconsCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblIconsCaption.Text = "lblIconsCaption"
        Me.lblIconsCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lbxIcons.BackColor = System.Drawing.SystemColors.Window
        Me.lbxIcons.DataSource = Nothing
        Me.lbxIcons.DisplayMember = Nothing
        Me.lbxIcons.EvenItemColor = System.Drawing.SystemColors.Window
        Me.lbxIcons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbxIcons.ImageList = Nothing
        Me.lbxIcons.ItemHeight = 20
        Me.lbxIcons.LineColor = System.Drawing.SystemColors.ControlText
        Me.lbxIcons.Location = New System.Drawing.Point(0, 36)
        Me.lbxIcons.SelectedIndex = -1
        Me.lbxIcons.ShowLines = False
        Me.lbxIcons.ShowScrollbar = True
        Me.lbxIcons.Size = New System.Drawing.Size(240, 232)
        Me.lbxIcons.TopIndex = 0
        Me.lbxIcons.Visible = False
        Me.lbxIcons.WrapText = False
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlIcons)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
