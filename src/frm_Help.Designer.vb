Partial Class frm_Help
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler Locked, AddressOf LockScreen
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlHelp As System.Windows.Forms.Panel
    Friend WithEvents ladvHelp As Resco.Controls.AdvancedList
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblHelpCaption As System.Windows.Forms.Label
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell3 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell6 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell7 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell7 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell8 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell9 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim SeparatorCell1 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell2 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell3 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell4 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell5 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Help))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblHelpCaption = New System.Windows.Forms.Label
        Me.ladvHelp = New Resco.Controls.AdvancedList
        Me.pnlHelp.Controls.Add(Me.pnlCaption)
        Me.pnlHelp.Controls.Add(Me.ladvHelp)
        Me.pnlHelp.Size = New System.Drawing.Size(240, 268)
        Me.pnlCaption.Controls.Add(Me.lblHelpCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblHelpCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHelpCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblHelpCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblHelpCaption.Text = "lblCaption"
        Me.lblHelpCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ladvHelp.Border = False
        Me.ladvHelp.Location = New System.Drawing.Point(0, 36)
        Me.ladvHelp.SelectionMode = Resco.Controls.SelectionMode.FullRowSelect
        Me.ladvHelp.Size = New System.Drawing.Size(240, 232)
        ImageCell1.Alignment = Resco.Controls.Alignment.BottomLeft
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(2, 2, 20, 20)
        ImageCell1.CellSource.ColumnIndex = 0
        ImageCell1.ImageList = Nothing
        TextCell1.AutoHeight = True
        TextCell1.Bounds = New System.Drawing.Rectangle(22, 0, -1, 16)
        TextCell1.CellSource.ColumnIndex = 1
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate1.CellTemplates.Add(ImageCell1)
        RowTemplate1.CellTemplates.Add(TextCell1)
        RowTemplate1.Height = 24
        RowTemplate1.Name = "Item"
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(8, 0, -1, 18)
        TextCell2.CellSource.ColumnIndex = 0
        TextCell2.Name = "txtOverview"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(104, 20, 16, 16)
        ImageCell2.CellSource.ConstantData = "25"
        ImageCell2.ImageIndex = 25
        ImageCell2.ImageList = Nothing
        ImageCell2.Name = "imgSafe"
        TextCell3.Alignment = Resco.Controls.Alignment.BottomCenter
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(122, 20, 72, 18)
        TextCell3.CellSource.ColumnIndex = 1
        TextCell3.Name = "txtSafe"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(32, 36, 16, 16)
        ImageCell4.CellSource.ConstantData = "19"
        ImageCell4.ImageIndex = 19
        ImageCell4.ImageList = Nothing
        ImageCell4.Name = "imgCategory"
        TextCell4.Alignment = Resco.Controls.Alignment.BottomCenter
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(50, 36, 72, 18)
        TextCell4.CellSource.ColumnIndex = 2
        TextCell4.Name = "txtCategory"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell3.AutoHeight = False
        ImageCell3.AutoTransparent = True
        ImageCell3.Bounds = New System.Drawing.Rectangle(176, 36, 16, 16)
        ImageCell3.CellSource.ConstantData = "20"
        ImageCell3.ImageIndex = 20
        ImageCell3.ImageList = Nothing
        ImageCell3.Name = "imgFiles"
        TextCell5.Alignment = Resco.Controls.Alignment.BottomRight
        TextCell5.AutoHeight = False
        TextCell5.Bounds = New System.Drawing.Rectangle(102, 36, 72, 18)
        TextCell5.CellSource.ColumnIndex = 3
        TextCell5.Name = "txtFiles"
        TextCell5.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(8, 52, 16, 16)
        ImageCell5.CellSource.ConstantData = "26"
        ImageCell5.ImageIndex = 26
        ImageCell5.ImageList = Nothing
        ImageCell5.Name = "imgRecord"
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(26, 52, 72, 18)
        TextCell6.CellSource.ColumnIndex = 4
        TextCell6.Name = "txtRecord"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell6.AutoHeight = False
        ImageCell6.AutoTransparent = True
        ImageCell6.Bounds = New System.Drawing.Rectangle(8, 68, 16, 16)
        ImageCell6.CellSource.ConstantData = "23"
        ImageCell6.ImageIndex = 23
        ImageCell6.ImageList = Nothing
        ImageCell6.Name = "imgCard"
        TextCell7.AutoHeight = False
        TextCell7.Bounds = New System.Drawing.Rectangle(26, 68, 72, 18)
        TextCell7.CellSource.ColumnIndex = 5
        TextCell7.Name = "txtCard"
        TextCell7.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell7.AutoHeight = False
        ImageCell7.AutoTransparent = True
        ImageCell7.Bounds = New System.Drawing.Rectangle(200, 52, 16, 16)
        ImageCell7.CellSource.ConstantData = "27"
        ImageCell7.ImageIndex = 27
        ImageCell7.ImageList = Nothing
        ImageCell7.Name = "imgFile"
        TextCell8.Alignment = Resco.Controls.Alignment.BottomRight
        TextCell8.AutoHeight = False
        TextCell8.Bounds = New System.Drawing.Rectangle(126, 52, 72, 18)
        TextCell8.CellSource.ColumnIndex = 6
        TextCell8.Name = "txtFile"
        TextCell8.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(200, 68, 16, 16)
        ImageCell8.CellSource.ConstantData = "28"
        ImageCell8.ImageIndex = 28
        ImageCell8.ImageList = Nothing
        ImageCell8.Name = "imgNotes"
        TextCell9.Alignment = Resco.Controls.Alignment.BottomRight
        TextCell9.AutoHeight = False
        TextCell9.Bounds = New System.Drawing.Rectangle(126, 68, 72, 18)
        TextCell9.CellSource.ColumnIndex = 7
        TextCell9.Name = "txtNote"
        TextCell9.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        SeparatorCell1.AutoHeight = False
        SeparatorCell1.Bounds = New System.Drawing.Rectangle(48, 36, 128, 1)
        SeparatorCell1.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell1.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        SeparatorCell2.AutoHeight = False
        SeparatorCell2.Bounds = New System.Drawing.Rectangle(16, 44, 16, 1)
        SeparatorCell2.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell2.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        SeparatorCell3.AutoHeight = False
        SeparatorCell3.Bounds = New System.Drawing.Rectangle(16, 44, 1, 8)
        SeparatorCell3.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell4.AutoHeight = False
        SeparatorCell4.Bounds = New System.Drawing.Rectangle(192, 44, 16, 1)
        SeparatorCell4.ForeColor = System.Drawing.Color.DarkGray
        SeparatorCell4.SeparatorType = Resco.Controls.SeparatorType.Horizontal
        SeparatorCell5.AutoHeight = False
        SeparatorCell5.Bounds = New System.Drawing.Rectangle(208, 44, 1, 8)
        SeparatorCell5.ForeColor = System.Drawing.Color.DarkGray
        RowTemplate2.CellTemplates.Add(TextCell2)
        RowTemplate2.CellTemplates.Add(ImageCell2)
        RowTemplate2.CellTemplates.Add(TextCell3)
        RowTemplate2.CellTemplates.Add(ImageCell4)
        RowTemplate2.CellTemplates.Add(TextCell4)
        RowTemplate2.CellTemplates.Add(ImageCell3)
        RowTemplate2.CellTemplates.Add(TextCell5)
        RowTemplate2.CellTemplates.Add(ImageCell5)
        RowTemplate2.CellTemplates.Add(TextCell6)
        RowTemplate2.CellTemplates.Add(ImageCell6)
        RowTemplate2.CellTemplates.Add(TextCell7)
        RowTemplate2.CellTemplates.Add(ImageCell7)
        RowTemplate2.CellTemplates.Add(TextCell8)
        RowTemplate2.CellTemplates.Add(ImageCell8)
        RowTemplate2.CellTemplates.Add(TextCell9)
        RowTemplate2.CellTemplates.Add(SeparatorCell1)
        RowTemplate2.CellTemplates.Add(SeparatorCell2)
        RowTemplate2.CellTemplates.Add(SeparatorCell3)
        RowTemplate2.CellTemplates.Add(SeparatorCell4)
        RowTemplate2.CellTemplates.Add(SeparatorCell5)
        RowTemplate2.Height = 86
        RowTemplate2.Name = "Overview"
        Me.ladvHelp.Templates.Add(RowTemplate1)
        Me.ladvHelp.Templates.Add(RowTemplate2)
        ' The help panel's size; FillToolBar adds the toolbar below it.
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.pnlHelp)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
