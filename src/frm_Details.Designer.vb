Imports Resco.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Details
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ladvDetails As Resco.Controls.AdvancedList
    Friend WithEvents pnlDetails As System.Windows.Forms.Panel

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell17 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell18 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell19 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell2 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim TextCell17 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell18 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell19 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell20 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell3 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell4 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell32 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate3 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell20 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell21 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell21 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell33 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell34 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell35 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate4 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell1 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell5 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate5 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell11 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell11 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell12 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell13 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate6 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell16 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell11 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell14 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell15 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Me.ladvDetails = New Resco.Controls.AdvancedList
        Me.pnlDetails = New System.Windows.Forms.Panel

        Me.ladvDetails.FooterRow = New Resco.Controls.HeaderRow(0, New String() {""})
        Me.ladvDetails.GridLines = False
        Me.ladvDetails.SelectionMode = CType(2, Resco.Controls.SelectionMode)
        Me.ladvDetails.ShowFooter = True
        Me.ladvDetails.Size = New System.Drawing.Size(240, 320)
        RowTemplate1.BackColor = System.Drawing.Color.LightGray
        ImageCell17.AutoHeight = False
        ImageCell17.AutoTransparent = True
        ImageCell17.Bounds = New System.Drawing.Rectangle(4, 5, 16, 16)
        ImageCell17.CellSource.ConstantData = "3"
        ImageCell17.ImageIndex = 3
        ImageCell17.ImageList = Nothing
        ImageCell17.Name = "imgBack"
        ImageCell18.AutoHeight = False
        ImageCell18.AutoTransparent = True
        ImageCell18.Bounds = New System.Drawing.Rectangle(22, 5, 16, 16)
        ImageCell18.CellSource.ConstantData = "2"
        ImageCell18.ImageIndex = 2
        ImageCell18.ImageList = Nothing
        ImageCell18.Name = "imgHelp"
        ImageCell19.AutoHeight = False
        ImageCell19.AutoTransparent = True
        ImageCell19.Bounds = New System.Drawing.Rectangle(40, 5, 16, 16)
        ImageCell19.CellSource.ConstantData = "6"
        ImageCell19.ImageIndex = 6
        ImageCell19.ImageList = Nothing
        ImageCell19.Name = "imgLock"
        SeparatorCell2.AutoHeight = False
        SeparatorCell2.Bounds = New System.Drawing.Rectangle(0, 0, -1, 1)
        SeparatorCell2.Name = "line"
        SeparatorCell2.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        TextCell17.Alignment = CType(1, Resco.Controls.Alignment)
        TextCell17.AutoHeight = False
        TextCell17.Bounds = New System.Drawing.Rectangle(60, 2, -1, 20)
        TextCell17.ForeColor = System.Drawing.Color.DarkGray
        TextCell17.FormatString = "myCodes Pro "
        TextCell17.Name = "myCodes"
        TextCell17.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)
        RowTemplate1.CellTemplates.Add(ImageCell17)
        RowTemplate1.CellTemplates.Add(ImageCell18)
        RowTemplate1.CellTemplates.Add(ImageCell19)
        RowTemplate1.CellTemplates.Add(SeparatorCell2)
        RowTemplate1.CellTemplates.Add(TextCell17)
        RowTemplate1.Height = 26
        RowTemplate1.Name = "FooterRow"
        TextCell18.AutoHeight = False
        TextCell18.Bounds = New System.Drawing.Rectangle(0, 0, 202, 16)
        TextCell18.CellSource.ColumnIndex = 0
        TextCell18.Name = "txtName"
        TextCell18.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell19.AutoHeight = False
        TextCell19.Bounds = New System.Drawing.Rectangle(6, 16, -1, 18)
        TextCell19.CellSource.ColumnIndex = 1
        TextCell19.Name = "txtValue"
        TextCell19.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell20.AutoHeight = False
        ImageCell20.AutoTransparent = True
        ImageCell20.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell20.CellSource.ConstantData = "9"
        ImageCell20.ImageIndex = 9
        ImageCell20.ImageList = Nothing
        ImageCell20.Name = "imgCopy"
        SeparatorCell3.AutoHeight = False
        SeparatorCell3.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell3.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell3.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell4.AutoHeight = False
        SeparatorCell4.Bounds = New System.Drawing.Rectangle(4, 16, 1, 16)
        SeparatorCell4.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell32.AutoHeight = False
        SeparatorCell32.Bounds = New System.Drawing.Rectangle(4, 32, 204, 1)
        SeparatorCell32.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell32.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        RowTemplate2.CellTemplates.Add(TextCell18)
        RowTemplate2.CellTemplates.Add(TextCell19)
        RowTemplate2.CellTemplates.Add(ImageCell20)
        RowTemplate2.CellTemplates.Add(SeparatorCell3)
        RowTemplate2.CellTemplates.Add(SeparatorCell4)
        RowTemplate2.CellTemplates.Add(SeparatorCell32)
        RowTemplate2.Height = 34
        RowTemplate2.Name = "StandardRow"
        TextCell20.AutoHeight = False
        TextCell20.Bounds = New System.Drawing.Rectangle(0, 0, -1, 16)
        TextCell20.CellSource.ColumnIndex = 0
        TextCell20.Name = "txtName"
        TextCell20.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell21.AutoHeight = True
        TextCell21.Bounds = New System.Drawing.Rectangle(6, 16, 202, 32)
        TextCell21.CellSource.ColumnIndex = 1
        TextCell21.Name = "txtValue"
        TextCell21.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell21.AutoHeight = False
        ImageCell21.AutoTransparent = True
        ImageCell21.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell21.CellSource.ConstantData = "9"
        ImageCell21.ImageIndex = 9
        ImageCell21.ImageList = Nothing
        ImageCell21.Name = "imgCopy"
        SeparatorCell33.AutoHeight = False
        SeparatorCell33.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell33.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell33.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell34.AutoHeight = False
        SeparatorCell34.Bounds = New System.Drawing.Rectangle(4, 16, 1, 32)
        SeparatorCell34.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell35.AutoHeight = False
        SeparatorCell35.Bounds = New System.Drawing.Rectangle(4, 54, 1, 4)
        SeparatorCell35.ForeColor = System.Drawing.Color.LightSlateGray
        RowTemplate3.CellTemplates.Add(TextCell20)
        RowTemplate3.CellTemplates.Add(TextCell21)
        RowTemplate3.CellTemplates.Add(ImageCell21)
        RowTemplate3.CellTemplates.Add(SeparatorCell33)
        RowTemplate3.CellTemplates.Add(SeparatorCell34)
        RowTemplate3.CellTemplates.Add(SeparatorCell35)
        RowTemplate3.Height = 64
        RowTemplate3.Name = "MultilineRow"
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell1.CellSource.ColumnIndex = 0
        TextCell1.Name = "txtName"
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell2.AutoHeight = True
        TextCell2.Bounds = New System.Drawing.Rectangle(6, 16, 202, 24)
        TextCell2.CellSource.ColumnIndex = 1
        TextCell2.Name = "txtValue"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell1.CellSource.ConstantData = "9"
        ImageCell1.ImageIndex = 9
        ImageCell1.ImageList = Nothing
        ImageCell1.Name = "imgCopy"
        SeparatorCell1.AutoHeight = False
        SeparatorCell1.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell1.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell1.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell5.AutoHeight = True
        SeparatorCell5.Bounds = New System.Drawing.Rectangle(4, 16, 1, 22)
        SeparatorCell5.ForeColor = System.Drawing.Color.LightSlateGray
        RowTemplate4.CellTemplates.Add(TextCell1)
        RowTemplate4.CellTemplates.Add(TextCell2)
        RowTemplate4.CellTemplates.Add(ImageCell1)
        RowTemplate4.CellTemplates.Add(SeparatorCell1)
        RowTemplate4.CellTemplates.Add(SeparatorCell5)
        RowTemplate4.Height = 40
        RowTemplate4.Name = "ValueRow"
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell3.CellSource.ColumnIndex = 0
        TextCell3.Name = "txtName"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell11.AutoHeight = False
        TextCell11.Bounds = New System.Drawing.Rectangle(6, 16, 202, 18)
        TextCell11.CellSource.ColumnIndex = 1
        TextCell11.Name = "txtValue"
        TextCell11.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(208, 8, 16, 16)
        ImageCell5.CellSource.ConstantData = "15"
        ImageCell5.ImageIndex = 15
        ImageCell5.ImageList = Nothing
        ImageCell5.Name = "imgWeb"
        SeparatorCell11.AutoHeight = False
        SeparatorCell11.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell11.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell11.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell12.AutoHeight = False
        SeparatorCell12.Bounds = New System.Drawing.Rectangle(4, 16, 1, 16)
        SeparatorCell12.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell13.AutoHeight = False
        SeparatorCell13.Bounds = New System.Drawing.Rectangle(4, 32, 204, 1)
        SeparatorCell13.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell13.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        RowTemplate5.CellTemplates.Add(TextCell3)
        RowTemplate5.CellTemplates.Add(TextCell11)
        RowTemplate5.CellTemplates.Add(ImageCell5)
        RowTemplate5.CellTemplates.Add(SeparatorCell11)
        RowTemplate5.CellTemplates.Add(SeparatorCell12)
        RowTemplate5.CellTemplates.Add(SeparatorCell13)
        RowTemplate5.Height = 34
        RowTemplate5.Name = "URLRow"
        TextCell16.AutoHeight = False
        TextCell16.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell16.CellSource.ColumnIndex = 0
        TextCell16.Name = "txtName"
        TextCell16.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell4.AutoHeight = True
        TextCell4.Bounds = New System.Drawing.Rectangle(6, 16, 202, 24)
        TextCell4.CellSource.ColumnIndex = 2
        TextCell4.Name = "txtValue"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        ImageCell11.AutoHeight = False
        ImageCell11.AutoTransparent = True
        ImageCell11.Bounds = New System.Drawing.Rectangle(208, 12, 16, 16)
        ImageCell11.CellSource.ConstantData = "9"
        ImageCell11.ImageIndex = 9
        ImageCell11.ImageList = Nothing
        ImageCell11.Name = "imgCopy"
        SeparatorCell14.AutoHeight = False
        SeparatorCell14.Bounds = New System.Drawing.Rectangle(0, 16, 4, 1)
        SeparatorCell14.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell14.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell15.AutoHeight = True
        SeparatorCell15.Bounds = New System.Drawing.Rectangle(4, 16, 1, 22)
        SeparatorCell15.ForeColor = System.Drawing.Color.LightSlateGray
        RowTemplate6.CellTemplates.Add(TextCell16)
        RowTemplate6.CellTemplates.Add(TextCell4)
        RowTemplate6.CellTemplates.Add(ImageCell11)
        RowTemplate6.CellTemplates.Add(SeparatorCell14)
        RowTemplate6.CellTemplates.Add(SeparatorCell15)
        RowTemplate6.Height = 40
        RowTemplate6.Name = "PasswordRow"
        Me.ladvDetails.Templates.Add(RowTemplate1)
        Me.ladvDetails.Templates.Add(RowTemplate2)
        Me.ladvDetails.Templates.Add(RowTemplate3)
        Me.ladvDetails.Templates.Add(RowTemplate4)
        Me.ladvDetails.Templates.Add(RowTemplate5)
        Me.ladvDetails.Templates.Add(RowTemplate6)

        Me.pnlDetails.Controls.Add(Me.ladvDetails)
        Me.pnlDetails.Size = New System.Drawing.Size(240, 320)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ClientSize = New System.Drawing.Size(320, 320)
        Me.Controls.Add(Me.pnlDetails)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Text = "myCodes Pro"
    End Sub
End Class
