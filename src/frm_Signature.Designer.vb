Partial Class frm_Signature
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlSignature As System.Windows.Forms.Panel
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblSignatureCaption As System.Windows.Forms.Label
    Friend WithEvents pbxSignature As System.Windows.Forms.PictureBox
    Friend WithEvents dtvSignature As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim ItemLink1 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Signature))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlSignature = New System.Windows.Forms.Panel
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblSignatureCaption = New System.Windows.Forms.Label
        Me.pbxSignature = New System.Windows.Forms.PictureBox
        Me.dtvSignature = New Resco.Controls.DetailView
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlSignature
        '
        Me.pnlSignature.BackColor = System.Drawing.Color.Transparent
        Me.pnlSignature.Controls.Add(Me.dtvSignature)
        Me.pnlSignature.Controls.Add(Me.pbxSignature)
        Me.pnlSignature.Controls.Add(Me.pnlCaption)
        Me.pnlSignature.Size = New System.Drawing.Size(240, 270)
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblSignatureCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblSignatureCaption
        '
        Me.lblSignatureCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSignatureCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblSignatureCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblSignatureCaption.Text = "lblSignatureCaption"
        Me.lblSignatureCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pbxSignature
        '
        Me.pbxSignature.BackColor = System.Drawing.Color.White
        Me.pbxSignature.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxSignature.Location = New System.Drawing.Point(3, 37)
        Me.pbxSignature.Size = New System.Drawing.Size(234, 130)
        '
        'dtvSignature
        '
        Me.dtvSignature.ForeColor = System.Drawing.SystemColors.ControlText
        ItemLink1.ButtonLike = True
        ItemLink1.Height = 20
        ItemLink1.Name = "dtvlnkClear"
        ItemLink1.Style = Resco.Controls.RescoItemStyle.Link
        ItemLink1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvSignature.Items.Add(ItemLink1)
        Me.dtvSignature.LabelWidth = 0
        Me.dtvSignature.Location = New System.Drawing.Point(0, 168)
        Me.dtvSignature.SeparatorWidth = 0
        Me.dtvSignature.Size = New System.Drawing.Size(240, 20)
        '
        'frm_Signature
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlSignature)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
