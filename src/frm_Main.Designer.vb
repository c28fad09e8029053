Partial Public Class frm_Main

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdRecord As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents pbxCategory As System.Windows.Forms.PictureBox
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents mitNew As System.Windows.Forms.MenuItem
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ladvMain As Resco.Controls.AdvancedList
    Friend WithEvents cmdCategory As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdFile As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblMainHeader As System.Windows.Forms.Label
    Friend WithEvents pnlMainHeader As System.Windows.Forms.Panel
    Friend WithEvents advL_MenuSys As Resco.Controls.AdvancedList
    Friend WithEvents pnlMainMenu As System.Windows.Forms.Panel
    Friend WithEvents limgLarge As System.Windows.Forms.ImageList
    Friend WithEvents mitProgram As System.Windows.Forms.MenuItem
    Friend WithEvents mitExtras As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu

    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Main))
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell3 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell1 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell6 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell7 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell2 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate3 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell9 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell3 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell4 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell5 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate4 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell10 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim SeparatorCell6 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell7 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim SeparatorCell8 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim RowTemplate5 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell11 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell7 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Me.limgLarge = New System.Windows.Forms.ImageList
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mitNew = New System.Windows.Forms.MenuItem
        Me.mitProgram = New System.Windows.Forms.MenuItem
        Me.mitExtras = New System.Windows.Forms.MenuItem
        Me.pnlMainMenu = New System.Windows.Forms.Panel
        Me.cmdFile = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdRecord = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdCategory = New OpenNETCF.Windows.Forms.ButtonEx
        Me.pnlMainHeader = New System.Windows.Forms.Panel
        Me.pbxCategory = New System.Windows.Forms.PictureBox
        Me.lblMainHeader = New System.Windows.Forms.Label
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.ladvMain = New Resco.Controls.AdvancedList
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.advL_MenuSys = New Resco.Controls.AdvancedList
        '
        'limgLarge
        '
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.limgLarge.ImageSize = New System.Drawing.Size(24, 24)
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mitNew)
        Me.mnuMain.MenuItems.Add(Me.mitProgram)
        Me.mnuMain.MenuItems.Add(Me.mitExtras)
        '
        'mitNew
        '
        Me.mitNew.Text = "mitNew"
        '
        'mitProgram
        '
        Me.mitProgram.Text = "mitProgram"
        '
        'mitExtras
        '
        Me.mitExtras.Text = "mitExtras"
        '
        'pnlMainMenu
        '
        Me.pnlMainMenu.Controls.Add(Me.cmdFile)
        Me.pnlMainMenu.Controls.Add(Me.cmdRecord)
        Me.pnlMainMenu.Controls.Add(Me.cmdCategory)
        Me.pnlMainMenu.Location = New System.Drawing.Point(0, 2)
        Me.pnlMainMenu.Size = New System.Drawing.Size(240, 32)
        '
        'cmdFile
        '
        Me.cmdFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdFile.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdFile.Location = New System.Drawing.Point(184, 4)
        Me.cmdFile.Size = New System.Drawing.Size(52, 24)
        '
        'cmdRecord
        '
        Me.cmdRecord.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdRecord.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdRecord.Location = New System.Drawing.Point(124, 4)
        Me.cmdRecord.Size = New System.Drawing.Size(52, 24)
        '
        'cmdCategory
        '
        Me.cmdCategory.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdCategory.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdCategory.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCategory.Location = New System.Drawing.Point(4, 4)
        Me.cmdCategory.Size = New System.Drawing.Size(112, 24)
        Me.cmdCategory.Text = "cmdCategory"
        '
        'pnlMainHeader
        '
        Me.pnlMainHeader.Controls.Add(Me.pbxCategory)
        Me.pnlMainHeader.Controls.Add(Me.lblMainHeader)
        Me.pnlMainHeader.Location = New System.Drawing.Point(0, 36)
        Me.pnlMainHeader.Size = New System.Drawing.Size(240, 18)
        '
        'pbxCategory
        '
        Me.pbxCategory.Location = New System.Drawing.Point(0, 1)
        Me.pbxCategory.Size = New System.Drawing.Size(16, 16)
        '
        'lblMainHeader
        '
        Me.lblMainHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblMainHeader.Location = New System.Drawing.Point(16, 2)
        Me.lblMainHeader.Size = New System.Drawing.Size(224, 18)
        Me.lblMainHeader.Text = "..."
        Me.lblMainHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.ladvMain)
        Me.pnlMain.Controls.Add(Me.pnlMainMenu)
        Me.pnlMain.Controls.Add(Me.pnlMainHeader)
        Me.pnlMain.Size = New System.Drawing.Size(240, 270)
        '
        'ladvMain
        '
        Me.ladvMain.Border = False
        Me.ladvMain.GridLines = False
        Me.ladvMain.Location = New System.Drawing.Point(0, 56)
        Me.ladvMain.MultiSelect = True
        Me.ladvMain.SelectionMode = CType(2, Resco.Controls.SelectionMode)
        Me.ladvMain.Size = New System.Drawing.Size(240, 216)
        RowTemplate1.BackColor = System.Drawing.Color.Transparent
        ImageCell1.Alignment = CType(0, Resco.Controls.Alignment)
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(0, 2, 16, 16)
        ImageCell1.CellSource.ConstantData = "16"
        ImageCell1.ImageIndex = 16
        ImageCell1.ImageList = Nothing
        ImageCell1.Name = "imgOpen"
        TextCell1.Alignment = CType(2, Resco.Controls.Alignment)
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(16, 2, 160, 18)
        TextCell1.CellSource.ColumnIndex = 1
        TextCell1.Name = "txtField00"
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(176, 2, 16, 16)
        ImageCell2.CellSource.ConstantData = "7"
        ImageCell2.ImageIndex = 7
        ImageCell2.ImageList = Nothing
        ImageCell2.Name = "imgEdit"
        ImageCell3.AutoHeight = False
        ImageCell3.AutoTransparent = True
        ImageCell3.Bounds = New System.Drawing.Rectangle(192, 2, 16, 16)
        ImageCell3.CellSource.ConstantData = "8"
        ImageCell3.ImageIndex = 8
        ImageCell3.ImageList = Nothing
        ImageCell3.Name = "imgDel"
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(208, 2, 16, 16)
        ImageCell4.CellSource.ConstantData = "10"
        ImageCell4.ImageIndex = 10
        ImageCell4.ImageList = Nothing
        ImageCell4.Name = "imgShow"
        SeparatorCell1.AutoHeight = True
        SeparatorCell1.Bounds = New System.Drawing.Rectangle(0, 20, 240, 1)
        SeparatorCell1.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell1.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        RowTemplate1.CellTemplates.Add(ImageCell1)
        RowTemplate1.CellTemplates.Add(TextCell1)
        RowTemplate1.CellTemplates.Add(ImageCell2)
        RowTemplate1.CellTemplates.Add(ImageCell3)
        RowTemplate1.CellTemplates.Add(ImageCell4)
        RowTemplate1.CellTemplates.Add(SeparatorCell1)
        RowTemplate1.Height = 22
        RowTemplate1.Name = "HeaderClosed"
        RowTemplate2.BackColor = System.Drawing.Color.Transparent
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(0, 2, 16, 16)
        ImageCell5.CellSource.ConstantData = "17"
        ImageCell5.ImageIndex = 17
        ImageCell5.ImageList = Nothing
        ImageCell5.Name = "imgClose"
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(16, 2, 160, 18)
        TextCell2.CellSource.ColumnIndex = 1
        TextCell2.Name = "txtField00"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        ImageCell6.AutoHeight = False
        ImageCell6.AutoTransparent = True
        ImageCell6.Bounds = New System.Drawing.Rectangle(176, 2, 16, 16)
        ImageCell6.CellSource.ConstantData = "7"
        ImageCell6.ImageIndex = 7
        ImageCell6.ImageList = Nothing
        ImageCell6.Name = "imgEdit"
        ImageCell7.AutoHeight = False
        ImageCell7.AutoTransparent = True
        ImageCell7.Bounds = New System.Drawing.Rectangle(192, 2, 16, 16)
        ImageCell7.CellSource.ConstantData = "8"
        ImageCell7.ImageIndex = 8
        ImageCell7.ImageList = Nothing
        ImageCell7.Name = "imgDelete"
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(208, 2, 16, 16)
        ImageCell8.CellSource.ConstantData = "10"
        ImageCell8.ImageIndex = 10
        ImageCell8.ImageList = Nothing
        ImageCell8.Name = "imgShow"
        SeparatorCell2.AutoHeight = True
        SeparatorCell2.Bounds = New System.Drawing.Rectangle(0, 20, 174, 1)
        SeparatorCell2.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell2.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        RowTemplate2.CellTemplates.Add(ImageCell5)
        RowTemplate2.CellTemplates.Add(TextCell2)
        RowTemplate2.CellTemplates.Add(ImageCell6)
        RowTemplate2.CellTemplates.Add(ImageCell7)
        RowTemplate2.CellTemplates.Add(ImageCell8)
        RowTemplate2.CellTemplates.Add(SeparatorCell2)
        RowTemplate2.Height = 22
        RowTemplate2.Name = "HeaderOpen"
        RowTemplate3.BackColor = System.Drawing.Color.Transparent
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell3.CellSource.ColumnIndex = 0
        TextCell3.Name = "txtName"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell4.Alignment = CType(2, Resco.Controls.Alignment)
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(6, 16, 200, 24)
        TextCell4.CellSource.ColumnIndex = 1
        TextCell4.Name = "txtValue"
        TextCell4.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        ImageCell9.AutoHeight = False
        ImageCell9.AutoTransparent = True
        ImageCell9.Bounds = New System.Drawing.Rectangle(208, 12, -1, 24)
        ImageCell9.CellSource.ConstantData = "9"
        ImageCell9.ImageIndex = 9
        ImageCell9.ImageList = Nothing
        ImageCell9.Name = "imgCopy"
        SeparatorCell3.AutoHeight = False
        SeparatorCell3.Bounds = New System.Drawing.Rectangle(0, 18, 4, 1)
        SeparatorCell3.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell3.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell4.AutoHeight = False
        SeparatorCell4.Bounds = New System.Drawing.Rectangle(4, 18, 1, 22)
        SeparatorCell4.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell5.AutoHeight = True
        SeparatorCell5.Bounds = New System.Drawing.Rectangle(4, 40, 204, 1)
        SeparatorCell5.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell5.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        RowTemplate3.CellTemplates.Add(TextCell3)
        RowTemplate3.CellTemplates.Add(TextCell4)
        RowTemplate3.CellTemplates.Add(ImageCell9)
        RowTemplate3.CellTemplates.Add(SeparatorCell3)
        RowTemplate3.CellTemplates.Add(SeparatorCell4)
        RowTemplate3.CellTemplates.Add(SeparatorCell5)
        RowTemplate3.Height = 41
        RowTemplate3.Name = "ValueRow"
        RowTemplate4.BackColor = System.Drawing.Color.Transparent
        TextCell5.AutoHeight = False
        TextCell5.Bounds = New System.Drawing.Rectangle(0, 0, 208, 16)
        TextCell5.Name = "tvtName"
        TextCell5.TextFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Underline)
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(6, 16, 200, 24)
        TextCell6.CellSource.ColumnIndex = 2
        TextCell6.Name = "txtValue"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        ImageCell10.AutoHeight = False
        ImageCell10.AutoTransparent = True
        ImageCell10.Bounds = New System.Drawing.Rectangle(208, 12, -1, 24)
        ImageCell10.CellSource.ConstantData = "9"
        ImageCell10.ImageIndex = 9
        ImageCell10.ImageList = Nothing
        ImageCell10.Name = "imgCopy"
        SeparatorCell6.AutoHeight = False
        SeparatorCell6.Bounds = New System.Drawing.Rectangle(0, 18, 4, 1)
        SeparatorCell6.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell6.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        SeparatorCell7.AutoHeight = False
        SeparatorCell7.Bounds = New System.Drawing.Rectangle(4, 18, 1, 22)
        SeparatorCell7.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell8.AutoHeight = True
        SeparatorCell8.Bounds = New System.Drawing.Rectangle(4, 40, 204, 1)
        SeparatorCell8.ForeColor = System.Drawing.Color.LightSlateGray
        SeparatorCell8.SeparatorType = CType(2, Resco.Controls.SeparatorType)
        RowTemplate4.CellTemplates.Add(TextCell5)
        RowTemplate4.CellTemplates.Add(TextCell6)
        RowTemplate4.CellTemplates.Add(ImageCell10)
        RowTemplate4.CellTemplates.Add(SeparatorCell6)
        RowTemplate4.CellTemplates.Add(SeparatorCell7)
        RowTemplate4.CellTemplates.Add(SeparatorCell8)
        RowTemplate4.Height = 41
        RowTemplate4.Name = "PasswordRow"
        Me.ladvMain.Templates.Add(RowTemplate1)
        Me.ladvMain.Templates.Add(RowTemplate2)
        Me.ladvMain.Templates.Add(RowTemplate3)
        Me.ladvMain.Templates.Add(RowTemplate4)
        '
        'advL_MenuSys
        '
        Me.advL_MenuSys.GridColor = System.Drawing.Color.LightSlateGray
        Me.advL_MenuSys.Location = New System.Drawing.Point(48, 320)
        Me.advL_MenuSys.ScrollbarWidth = 1
        Me.advL_MenuSys.SelectionMode = CType(2, Resco.Controls.SelectionMode)
        Me.advL_MenuSys.Size = New System.Drawing.Size(124, 48)
        ImageCell11.AutoHeight = False
        ImageCell11.AutoTransparent = True
        ImageCell11.Border = CType(3, Resco.Controls.BorderType)
        ImageCell11.Bounds = New System.Drawing.Rectangle(3, 3, 24, 24)
        ImageCell11.CellSource.ColumnIndex = 0
        ImageCell11.ImageList = Me.limgLarge
        ImageCell11.Name = "imgCell"
        TextCell7.AutoHeight = False
        TextCell7.Bounds = New System.Drawing.Rectangle(32, 8, -1, 20)
        TextCell7.Name = "txtCell"
        TextCell7.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate5.CellTemplates.Add(ImageCell11)
        RowTemplate5.CellTemplates.Add(TextCell7)
        RowTemplate5.Height = 30
        RowTemplate5.Name = "systemMenu"
        Me.advL_MenuSys.Templates.Add(RowTemplate5)
        Me.advL_MenuSys.Visible = False
        '
        'frm_Main
        '
        Me.ClientSize = New System.Drawing.Size(482, 401)
        Me.Controls.Add(Me.advL_MenuSys)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
