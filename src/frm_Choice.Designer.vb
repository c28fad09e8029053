Partial Public Class frm_Choice
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler Locked, AddressOf LockScreen
        RemoveHandler UnLocked, AddressOf UnlockScreen
        MyBase.Dispose(disposing)
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlChoice As System.Windows.Forms.Panel
    Friend WithEvents ladvChoice As Resco.Controls.AdvancedList
    Friend WithEvents pnlChoiceMenu As System.Windows.Forms.Panel
    Friend WithEvents cmdBack As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdAdd As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdOpen As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents pnlChoiceHeader As System.Windows.Forms.Panel
    Friend WithEvents lblChoiceHeader As System.Windows.Forms.Label
    Friend WithEvents limgLarge As System.Windows.Forms.ImageList
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Choice))
        Dim tmplCat As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim imgFavw As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim txtNamew As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim imgEditw As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim imgDelw As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim txtDescw As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim imgActionw As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim tmplCatnoedit As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim imgFav As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim txtName As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim txtDesc As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim imgAction As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Me.limgLarge = New System.Windows.Forms.ImageList
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlChoice = New System.Windows.Forms.Panel
        Me.pnlChoiceHeader = New System.Windows.Forms.Panel
        Me.lblChoiceHeader = New System.Windows.Forms.Label
        Me.pnlChoiceMenu = New System.Windows.Forms.Panel
        Me.cmdAdd = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdBack = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdOpen = New OpenNETCF.Windows.Forms.ButtonEx
        Me.ladvChoice = New Resco.Controls.AdvancedList
        '
        'limgLarge
        '
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.limgLarge.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.limgLarge.ImageSize = New System.Drawing.Size(24, 24)
        '
        'pnlChoice
        '
        Me.pnlChoice.BackColor = System.Drawing.Color.Transparent
        Me.pnlChoice.Controls.Add(Me.pnlChoiceHeader)
        Me.pnlChoice.Controls.Add(Me.pnlChoiceMenu)
        Me.pnlChoice.Controls.Add(Me.ladvChoice)
        Me.pnlChoice.Size = New System.Drawing.Size(240, 270)
        '
        'pnlChoiceHeader
        '
        Me.pnlChoiceHeader.Controls.Add(Me.lblChoiceHeader)
        Me.pnlChoiceHeader.Location = New System.Drawing.Point(0, 36)
        Me.pnlChoiceHeader.Size = New System.Drawing.Size(240, 18)
        '
        'lblChoiceHeader
        '
        Me.lblChoiceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblChoiceHeader.Location = New System.Drawing.Point(0, 2)
        Me.lblChoiceHeader.Size = New System.Drawing.Size(240, 18)
        Me.lblChoiceHeader.Text = "lblChoiceHeader"
        Me.lblChoiceHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlChoiceMenu
        '
        Me.pnlChoiceMenu.Controls.Add(Me.cmdAdd)
        Me.pnlChoiceMenu.Controls.Add(Me.cmdBack)
        Me.pnlChoiceMenu.Controls.Add(Me.cmdOpen)
        Me.pnlChoiceMenu.Location = New System.Drawing.Point(0, 2)
        Me.pnlChoiceMenu.Size = New System.Drawing.Size(240, 32)
        '
        'cmdAdd
        '
        Me.cmdAdd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAdd.Location = New System.Drawing.Point(124, 4)
        Me.cmdAdd.Size = New System.Drawing.Size(112, 24)
        '
        'cmdBack
        '
        Me.cmdBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdBack.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdBack.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdBack.Location = New System.Drawing.Point(4, 4)
        Me.cmdBack.Size = New System.Drawing.Size(112, 24)
        Me.cmdBack.Text = "cmdBack"
        '
        'cmdOpen
        '
        Me.cmdOpen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdOpen.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdOpen.Location = New System.Drawing.Point(248, 4)
        Me.cmdOpen.Size = New System.Drawing.Size(52, 24)
        Me.cmdOpen.Visible = False
        '
        'ladvChoice
        '
        Me.ladvChoice.Border = False
        Me.ladvChoice.DataRows.Add(New Resco.Controls.Row(0, 0, New String() {"0", "Name", "Beschreibung"}))
        Me.ladvChoice.Location = New System.Drawing.Point(0, 54)
        Me.ladvChoice.SelectionMode = Resco.Controls.SelectionMode.MultiSimple
        Me.ladvChoice.Size = New System.Drawing.Size(240, 216)
        tmplCat.BackColor = System.Drawing.Color.Transparent
        imgFavw.Alignment = Resco.Controls.Alignment.MiddleLeft
        imgFavw.AutoHeight = False
        imgFavw.AutoTransparent = True
        imgFavw.Bounds = New System.Drawing.Rectangle(0, 0, 24, 24)
        imgFavw.CellSource.ColumnIndex = 3
        imgFavw.ImageList = Me.limgLarge
        imgFavw.Name = "imgSel"
        txtNamew.Alignment = Resco.Controls.Alignment.MiddleCenter
        txtNamew.AutoHeight = False
        txtNamew.Bounds = New System.Drawing.Rectangle(24, 0, 157, 24)
        txtNamew.CellSource.ColumnIndex = 1
        txtNamew.Name = "txtName"
        txtNamew.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        imgEditw.Alignment = Resco.Controls.Alignment.MiddleCenter
        imgEditw.AutoHeight = False
        imgEditw.AutoTransparent = True
        imgEditw.Bounds = New System.Drawing.Rectangle(195, 0, 16, 24)
        imgEditw.CellSource.ConstantData = "7"
        imgEditw.ImageIndex = 7
        imgEditw.ImageList = Nothing
        imgEditw.Name = "imgEdit"
        imgDelw.Alignment = Resco.Controls.Alignment.MiddleCenter
        imgDelw.AutoHeight = False
        imgDelw.AutoTransparent = True
        imgDelw.Bounds = New System.Drawing.Rectangle(211, 0, 16, 24)
        imgDelw.CellSource.ConstantData = "8"
        imgDelw.ImageIndex = 8
        imgDelw.ImageList = Nothing
        imgDelw.Name = "imgDel"
        txtDescw.Alignment = Resco.Controls.Alignment.MiddleCenter
        txtDescw.AutoHeight = False
        txtDescw.Bounds = New System.Drawing.Rectangle(177, 0, 4, 24)
        txtDescw.CellSource.ColumnIndex = 2
        txtDescw.Name = "txtDesc"
        txtDescw.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        imgActionw.Alignment = Resco.Controls.Alignment.MiddleCenter
        imgActionw.AutoHeight = False
        imgActionw.AutoTransparent = True
        imgActionw.Bounds = New System.Drawing.Rectangle(179, 0, 16, 24)
        imgActionw.CellSource.ColumnIndex = 4
        imgActionw.ImageList = Nothing
        imgActionw.Name = "imgAction"
        tmplCat.CellTemplates.Add(imgFavw)
        tmplCat.CellTemplates.Add(txtNamew)
        tmplCat.CellTemplates.Add(imgEditw)
        tmplCat.CellTemplates.Add(imgDelw)
        tmplCat.CellTemplates.Add(txtDescw)
        tmplCat.CellTemplates.Add(imgActionw)
        tmplCat.Height = 24
        tmplCat.Name = "tmplCat"
        imgFav.Alignment = Resco.Controls.Alignment.MiddleLeft
        imgFav.AutoHeight = False
        imgFav.AutoTransparent = True
        imgFav.Bounds = New System.Drawing.Rectangle(0, 0, 24, 24)
        imgFav.CellSource.ColumnIndex = 3
        imgFav.ImageList = Me.limgLarge
        imgFav.Name = "imgSel"
        txtName.Alignment = Resco.Controls.Alignment.MiddleCenter
        txtName.AutoHeight = False
        txtName.Bounds = New System.Drawing.Rectangle(24, 0, 157, 24)
        txtName.Name = "txtName"
        txtName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        txtDesc.Alignment = Resco.Controls.Alignment.MiddleCenter
        txtDesc.AutoHeight = False
        txtDesc.Bounds = New System.Drawing.Rectangle(177, 0, 4, 24)
        txtDesc.CellSource.ColumnIndex = 2
        txtDesc.Name = "txtDesc"
        txtDesc.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        imgAction.Alignment = Resco.Controls.Alignment.MiddleCenter
        imgAction.AutoHeight = False
        imgAction.AutoTransparent = True
        imgAction.Bounds = New System.Drawing.Rectangle(179, 0, 12, 24)
        imgAction.CellSource.ColumnIndex = 4
        imgAction.ImageList = Nothing
        imgAction.Name = "imgAction"
        tmplCatnoedit.CellTemplates.Add(imgFav)
        tmplCatnoedit.CellTemplates.Add(txtName)
        tmplCatnoedit.CellTemplates.Add(txtDesc)
        tmplCatnoedit.CellTemplates.Add(imgAction)
        tmplCatnoedit.Height = 24
        tmplCatnoedit.Name = "tmplCatNoEdit"
        Me.ladvChoice.Templates.Add(tmplCat)
        Me.ladvChoice.Templates.Add(tmplCatnoedit)
        '
        'frm_Choice
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlChoice)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
