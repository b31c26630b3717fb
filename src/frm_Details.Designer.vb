Partial Class frm_Details
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ladvDetails As Resco.Controls.AdvancedList
    Friend WithEvents pnlDetails As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RowTemplate7 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell3 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell1 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim RowTemplate8 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell2 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell3 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell4 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate9 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell5 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell6 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell7 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate10 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell7 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell6 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell8 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell9 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate11 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell8 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell9 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell7 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell10 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell11 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell12 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate12 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell10 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell11 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell13 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell14 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Me.ladvDetails = New Resco.Controls.AdvancedList
        Me.pnlDetails = New System.Windows.Forms.Panel
        '
        'ladvDetails
        '
        Me.ladvDetails.FooterRow = New Resco.Controls.HeaderRow(0, New String() {""})
        Me.ladvDetails.GridLines = False
        Me.ladvDetails.SelectionMode = Resco.Controls.SelectionMode.SelectHidden
        Me.ladvDetails.ShowFooter = True
        Me.ladvDetails.Size = New System.Drawing.Size(240, 320)
        '
        'RowTemplate7
        '
        RowTemplate7.BackColor = System.Drawing.Color.LightGray
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(4, 5, 16, 16)
        ImageCell1.CellSource.ConstantData = "3"
        ImageCell1.ImageIndex = 3
        ImageCell1.ImageList = Nothing
        ImageCell1.Name = "imgBack"
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(22, 5, 16, 16)
        ImageCell2.CellSource.ConstantData = "2"
        ImageCell2.ImageIndex = 2
        ImageCell2.ImageList = Nothing
        ImageCell2.Name = "imgHelp"
        ImageCell3.AutoHeight = False
        ImageCell3.AutoTransparent = True
        ImageCell3.Bounds = New System.Drawing.Rectangle(40, 5, 16, 16)
        ImageCell3.CellSource.ConstantData = "6"
        ImageCell3.ImageIndex = 6
        ImageCell3.ImageList = Nothing
        ImageCell3.Name = "imgLock"
        SeparatorCell1.AutoHeight = False
        SeparatorCell1.Bounds = New System.Drawing.Rectangle(0, 0, -1, 1)
        SeparatorCell1.Name = "line"
        SeparatorCell1.SeparatorType = Resco.Controls.SeparatorType.Shadow
        TextCell1.Alignment = Resco.Controls.Alignment.MiddleRight
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(60, 2, -1, 20)
        TextCell1.ForeColor = System.Drawing.Color.DarkGray
        TextCell1.FormatString = "myCodes Pro "
        TextCell1.Name = "myCodes"
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        RowTemplate7.CellTemplates.Add(ImageCell1)
        RowTemplate7.CellTemplates.Add(ImageCell2)
        RowTemplate7.CellTemplates.Add(ImageCell3)
        RowTemplate7.CellTemplates.Add(SeparatorCell1)
        RowTemplate7.CellTemplates.Add(TextCell1)
        RowTemplate7.Height = 26
        RowTemplate7.Name = "FooterRow"
        '
        'RowTemplate8
        '
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(0, 0, 202, 16)
        TextCell2.CellSource.ColumnIndex = 0
        TextCell2.Name = "txtName"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(6, 16, -1, 18)
        TextCell3.CellSource.ColumnIndex = 1
        TextCell3.Name = "txtValue"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell4.CellSource.ConstantData = "9"
        ImageCell4.ImageIndex = 9
        ImageCell4.ImageList = Nothing
        ImageCell4.Name = "imgCopy"
        SeparatorCell2.AutoHeight = False
        SeparatorCell2.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell2.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell2.SeparatorType = Resco.Controls.SeparatorType.Shadow
        SeparatorCell3.AutoHeight = False
        SeparatorCell3.Bounds = New System.Drawing.Rectangle(4, 16, 1, 16)
        SeparatorCell3.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell4.AutoHeight = False
        SeparatorCell4.Bounds = New System.Drawing.Rectangle(4, 32, 204, 1)
        SeparatorCell4.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell4.SeparatorType = Resco.Controls.SeparatorType.Shadow
        RowTemplate8.CellTemplates.Add(TextCell2)
        RowTemplate8.CellTemplates.Add(TextCell3)
        RowTemplate8.CellTemplates.Add(ImageCell4)
        RowTemplate8.CellTemplates.Add(SeparatorCell2)
        RowTemplate8.CellTemplates.Add(SeparatorCell3)
        RowTemplate8.CellTemplates.Add(SeparatorCell4)
        RowTemplate8.Height = 34
        RowTemplate8.Name = "StandardRow"
        '
        'RowTemplate9
        '
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(0, 0, -1, 16)
        TextCell4.CellSource.ColumnIndex = 0
        TextCell4.Name = "txtName"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell5.AutoHeight = True
        TextCell5.Bounds = New System.Drawing.Rectangle(6, 16, 202, 32)
        TextCell5.CellSource.ColumnIndex = 1
        TextCell5.Name = "txtValue"
        TextCell5.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell5.CellSource.ConstantData = "9"
        ImageCell5.ImageIndex = 9
        ImageCell5.ImageList = Nothing
        ImageCell5.Name = "imgCopy"
        SeparatorCell5.AutoHeight = False
        SeparatorCell5.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell5.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell5.SeparatorType = Resco.Controls.SeparatorType.Shadow
        SeparatorCell6.AutoHeight = False
        SeparatorCell6.Bounds = New System.Drawing.Rectangle(4, 16, 1, 32)
        SeparatorCell6.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell7.AutoHeight = False
        SeparatorCell7.Bounds = New System.Drawing.Rectangle(4, 54, 1, 4)
        SeparatorCell7.ForeColor = System.Drawing.Color.LightSlateGray
        RowTemplate9.CellTemplates.Add(TextCell4)
        RowTemplate9.CellTemplates.Add(TextCell5)
        RowTemplate9.CellTemplates.Add(ImageCell5)
        RowTemplate9.CellTemplates.Add(SeparatorCell5)
        RowTemplate9.CellTemplates.Add(SeparatorCell6)
        RowTemplate9.CellTemplates.Add(SeparatorCell7)
        RowTemplate9.Height = 64
        RowTemplate9.Name = "MultilineRow"
        '
        'RowTemplate10
        '
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell6.CellSource.ColumnIndex = 0
        TextCell6.Name = "txtName"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell7.AutoHeight = True
        TextCell7.Bounds = New System.Drawing.Rectangle(6, 16, 202, 24)
        TextCell7.CellSource.ColumnIndex = 1
        TextCell7.Name = "txtValue"
        TextCell7.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        ImageCell6.AutoHeight = False
        ImageCell6.AutoTransparent = True
        ImageCell6.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell6.CellSource.ConstantData = "9"
        ImageCell6.ImageIndex = 9
        ImageCell6.ImageList = Nothing
        ImageCell6.Name = "imgCopy"
        SeparatorCell8.AutoHeight = False
        SeparatorCell8.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell8.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell8.SeparatorType = Resco.Controls.SeparatorType.Shadow
        SeparatorCell9.AutoHeight = True
        SeparatorCell9.Bounds = New System.Drawing.Rectangle(4, 16, 1, 22)
        SeparatorCell9.ForeColor = System.Drawing.Color.LightSlateGray
        RowTemplate10.CellTemplates.Add(TextCell6)
        RowTemplate10.CellTemplates.Add(TextCell7)
        RowTemplate10.CellTemplates.Add(ImageCell6)
        RowTemplate10.CellTemplates.Add(SeparatorCell8)
        RowTemplate10.CellTemplates.Add(SeparatorCell9)
        RowTemplate10.Height = 40
        RowTemplate10.Name = "ValueRow"
        '
        'RowTemplate11
        '
        TextCell8.AutoHeight = False
        TextCell8.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell8.CellSource.ColumnIndex = 0
        TextCell8.Name = "txtName"
        TextCell8.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell9.AutoHeight = False
        TextCell9.Bounds = New System.Drawing.Rectangle(6, 16, 202, 18)
        TextCell9.CellSource.ColumnIndex = 1
        TextCell9.Name = "txtValue"
        TextCell9.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell7.AutoHeight = False
        ImageCell7.AutoTransparent = True
        ImageCell7.Bounds = New System.Drawing.Rectangle(208, 8, 16, 16)
        ImageCell7.CellSource.ConstantData = "15"
        ImageCell7.ImageIndex = 15
        ImageCell7.ImageList = Nothing
        ImageCell7.Name = "imgWeb"
        SeparatorCell10.AutoHeight = False
        SeparatorCell10.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell10.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell10.SeparatorType = Resco.Controls.SeparatorType.Shadow
        SeparatorCell11.AutoHeight = False
        SeparatorCell11.Bounds = New System.Drawing.Rectangle(4, 16, 1, 16)
        SeparatorCell11.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell12.AutoHeight = False
        SeparatorCell12.Bounds = New System.Drawing.Rectangle(4, 32, 204, 1)
        SeparatorCell12.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell12.SeparatorType = Resco.Controls.SeparatorType.Shadow
        RowTemplate11.CellTemplates.Add(TextCell8)
        RowTemplate11.CellTemplates.Add(TextCell9)
        RowTemplate11.CellTemplates.Add(ImageCell7)
        RowTemplate11.CellTemplates.Add(SeparatorCell10)
        RowTemplate11.CellTemplates.Add(SeparatorCell11)
        RowTemplate11.CellTemplates.Add(SeparatorCell12)
        RowTemplate11.Height = 34
        RowTemplate11.Name = "URLRow"
        '
        'RowTemplate12
        '
        TextCell10.AutoHeight = False
        TextCell10.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell10.CellSource.ColumnIndex = 0
        TextCell10.Name = "txtName"
        TextCell10.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell11.AutoHeight = True
        TextCell11.Bounds = New System.Drawing.Rectangle(6, 16, 202, 24)
        TextCell11.CellSource.ColumnIndex = 2
        TextCell11.Name = "txtValue"
        TextCell11.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell8.CellSource.ConstantData = "9"
        ImageCell8.ImageIndex = 9
        ImageCell8.ImageList = Nothing
        ImageCell8.Name = "imgCopy"
        SeparatorCell13.AutoHeight = False
        SeparatorCell13.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell13.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell13.SeparatorType = Resco.Controls.SeparatorType.Shadow
        SeparatorCell14.AutoHeight = True
        SeparatorCell14.Bounds = New System.Drawing.Rectangle(4, 16, 1, 22)
        SeparatorCell14.ForeColor = System.Drawing.Color.LightSlateGray
        RowTemplate12.CellTemplates.Add(TextCell10)
        RowTemplate12.CellTemplates.Add(TextCell11)
        RowTemplate12.CellTemplates.Add(ImageCell8)
        RowTemplate12.CellTemplates.Add(SeparatorCell13)
        RowTemplate12.CellTemplates.Add(SeparatorCell14)
        RowTemplate12.Height = 40
        RowTemplate12.Name = "PasswordRow"
        '
        'ladvDetails
        '
        Me.ladvDetails.Templates.Add(RowTemplate7)
        Me.ladvDetails.Templates.Add(RowTemplate8)
        Me.ladvDetails.Templates.Add(RowTemplate9)
        Me.ladvDetails.Templates.Add(RowTemplate10)
        Me.ladvDetails.Templates.Add(RowTemplate11)
        Me.ladvDetails.Templates.Add(RowTemplate12)
        '
        'pnlDetails
        '
        Me.pnlDetails.Controls.Add(Me.ladvDetails)
        Me.pnlDetails.Size = New System.Drawing.Size(240, 320)
        '
        'frm_Details
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ClientSize = New System.Drawing.Size(320, 320)
        Me.Controls.Add(Me.pnlDetails)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Text = "myCodes Pro"

    End Sub

End Class
