Imports Resco
Imports Resco.Controls

Partial Public Class frm_LogIn

   'Form overrides dispose to clean up the component list.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      MyBase.Dispose(disposing)
   End Sub

   Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
   Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
   Friend WithEvents mitDatabase As System.Windows.Forms.MenuItem
   Friend WithEvents mitProgram As System.Windows.Forms.MenuItem
   Friend WithEvents mitExtras As System.Windows.Forms.MenuItem
   Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
   Friend WithEvents pnlLogIn As System.Windows.Forms.Panel
   Friend WithEvents advL_MenuSys As Resco.Controls.AdvancedList
   Friend WithEvents limgLarge As System.Windows.Forms.ImageList
   Friend WithEvents limgSmall As System.Windows.Forms.ImageList
   Friend WithEvents pnlHeader As System.Windows.Forms.Panel
   Friend WithEvents pnlMenu As System.Windows.Forms.Panel
   Friend WithEvents cmdAddDB As OpenNETCF.Windows.Forms.ButtonEx
   Friend WithEvents cmdSelectDB As OpenNETCF.Windows.Forms.ButtonEx
   Friend WithEvents cmdLogIn As OpenNETCF.Windows.Forms.ButtonEx
   Friend WithEvents dtvLogIn As Resco.Controls.DetailView
   Friend WithEvents lblLogInHeader As System.Windows.Forms.Label

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_LogIn))
      Dim dtvlblIntro As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
      Dim dtvtxtDatabase As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
      Dim dtvLine As Resco.Controls.Item = New Resco.Controls.Item
      Dim dtvtxtPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
      Dim systemMenu As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
      Dim imgCell As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
      Dim txtCell As Resco.Controls.TextCell = New Resco.Controls.TextCell
      Me.limgLarge = New System.Windows.Forms.ImageList
      Me.mnuMain = New System.Windows.Forms.MainMenu
      Me.mitDatabase = New System.Windows.Forms.MenuItem
      Me.mitProgram = New System.Windows.Forms.MenuItem
      Me.mitExtras = New System.Windows.Forms.MenuItem
      Me.tbarMain = New System.Windows.Forms.ToolBar
      Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
      Me.pnlLogIn = New System.Windows.Forms.Panel
      Me.cmdLogIn = New OpenNETCF.Windows.Forms.ButtonEx
      Me.dtvLogIn = New Resco.Controls.DetailView
      Me.pnlHeader = New System.Windows.Forms.Panel
      Me.lblLogInHeader = New System.Windows.Forms.Label
      Me.pnlMenu = New System.Windows.Forms.Panel
      Me.cmdAddDB = New OpenNETCF.Windows.Forms.ButtonEx
      Me.cmdSelectDB = New OpenNETCF.Windows.Forms.ButtonEx
      Me.advL_MenuSys = New Resco.Controls.AdvancedList
      Me.limgSmall = New System.Windows.Forms.ImageList

      limgLarge.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
      limgLarge.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
      limgLarge.ImageSize = New System.Drawing.Size(24, 24)

      mnuMain.MenuItems.Add(Me.mitDatabase)
      mnuMain.MenuItems.Add(Me.mitProgram)
      mnuMain.MenuItems.Add(Me.mitExtras)

      mitDatabase.Text = "mitDatabase"
      mitProgram.Text = "mitProgram"
      mitExtras.Text = "mitExtras"

      Me.pnlLogIn.Controls.Add(Me.cmdLogIn)
      Me.pnlLogIn.Controls.Add(Me.dtvLogIn)
      Me.pnlLogIn.Controls.Add(Me.pnlHeader)
      Me.pnlLogIn.Controls.Add(Me.pnlMenu)
      Me.pnlLogIn.Size = New System.Drawing.Size(240, 272)

      Me.cmdLogIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.cmdLogIn.Enabled = False
      Me.cmdLogIn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      Me.cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
      Me.cmdLogIn.Location = New System.Drawing.Point(122, 160)
      Me.cmdLogIn.Size = New System.Drawing.Size(112, 24)
      Me.cmdLogIn.Text = "cmdLogIn"

      Me.dtvLogIn.ForeColor = System.Drawing.SystemColors.ControlText

      dtvlblIntro.Enabled = False
      dtvlblIntro.Height = 0
      dtvlblIntro.ItemBorder = Resco.Controls.ItemBorder.None
      dtvlblIntro.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
      dtvlblIntro.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      dtvlblIntro.LabelHeight = 64
      dtvlblIntro.MultiLine = True
      dtvlblIntro.Name = "dtvlblIntro"
      dtvlblIntro.Style = Resco.Controls.RescoItemStyle.Line
      dtvlblIntro.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      dtvlblIntro.WordWrap = True

      dtvtxtDatabase.Enabled = False
      dtvtxtDatabase.Label = "dtvtxtDatabase"
      dtvtxtDatabase.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      dtvtxtDatabase.Name = "dtvtxtDatabase"
      dtvtxtDatabase.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)

      dtvLine.Height = 4
      dtvLine.ItemBorder = Resco.Controls.ItemBorder.None

      dtvtxtPassword.Label = "dtvtxtPassword"
      dtvtxtPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      dtvtxtPassword.MaxLength = 64
      dtvtxtPassword.Name = "dtvtxtPassword"
      dtvtxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
      dtvtxtPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)

      Me.dtvLogIn.Items.Add(dtvlblIntro)
      Me.dtvLogIn.Items.Add(dtvtxtDatabase)
      Me.dtvLogIn.Items.Add(dtvLine)
      Me.dtvLogIn.Items.Add(dtvtxtPassword)
      Me.dtvLogIn.LabelWidth = 72
      Me.dtvLogIn.Location = New System.Drawing.Point(0, 54)
      Me.dtvLogIn.Size = New System.Drawing.Size(240, 218)

      Me.pnlHeader.Controls.Add(Me.lblLogInHeader)
      Me.pnlHeader.Location = New System.Drawing.Point(0, 36)
      Me.pnlHeader.Size = New System.Drawing.Size(240, 18)

      Me.lblLogInHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
      Me.lblLogInHeader.Location = New System.Drawing.Point(0, 2)
      Me.lblLogInHeader.Size = New System.Drawing.Size(240, 18)
      Me.lblLogInHeader.Text = "lblLogInHeader"
      Me.lblLogInHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter

      Me.pnlMenu.Controls.Add(Me.cmdAddDB)
      Me.pnlMenu.Controls.Add(Me.cmdSelectDB)
      Me.pnlMenu.Location = New System.Drawing.Point(0, 2)
      Me.pnlMenu.Size = New System.Drawing.Size(240, 32)

      Me.cmdAddDB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.cmdAddDB.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      Me.cmdAddDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
      Me.cmdAddDB.Location = New System.Drawing.Point(124, 4)
      Me.cmdAddDB.Size = New System.Drawing.Size(112, 24)
      Me.cmdAddDB.Text = "cmdAddDB"
      Me.cmdSelectDB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.cmdSelectDB.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      Me.cmdSelectDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
      Me.cmdSelectDB.Location = New System.Drawing.Point(4, 4)
      Me.cmdSelectDB.Size = New System.Drawing.Size(112, 24)
      Me.cmdSelectDB.Text = "cmdSelectDB"

      Me.advL_MenuSys.GridColor = System.Drawing.Color.LightSlateGray
      Me.advL_MenuSys.Location = New System.Drawing.Point(40, 328)
      Me.advL_MenuSys.ScrollbarWidth = 1
      Me.advL_MenuSys.SelectionMode = Resco.Controls.SelectionMode.One
      Me.advL_MenuSys.Size = New System.Drawing.Size(124, 48)

      imgCell.AutoHeight = False
      imgCell.AutoTransparent = True
      imgCell.Border = CType(3, Resco.Controls.BorderType)
      imgCell.Bounds = New System.Drawing.Rectangle(3, 3, 24, 24)
      imgCell.CellSource.ColumnIndex = 0
      imgCell.ImageList = Me.limgLarge
      imgCell.Name = "imgCell"

      txtCell.AutoHeight = False
      txtCell.Bounds = New System.Drawing.Rectangle(32, 8, -1, 20)
      txtCell.Name = "txtCell"
      txtCell.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)

      systemMenu.CellTemplates.Add(imgCell)
      systemMenu.CellTemplates.Add(txtCell)
      systemMenu.Height = 30
      systemMenu.Name = "systemMenu"
      Me.advL_MenuSys.Templates.Add(systemMenu)
      Me.advL_MenuSys.Visible = False

      Me.limgSmall.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource21"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource22"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource23"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource24"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource25"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource26"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource27"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource28"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource29"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource30"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource31"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource32"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource33"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource34"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource35"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource36"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource37"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource38"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource39"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource40"), System.Drawing.Image))
      Me.limgSmall.Images.Add(CType(resources.GetObject("resource41"), System.Drawing.Image))
      Me.limgSmall.ImageSize = New System.Drawing.Size(16, 16)

      Me.ClientSize = New System.Drawing.Size(240, 320)
      Me.Controls.Add(Me.advL_MenuSys)
      Me.Controls.Add(Me.pnlLogIn)
      Me.Controls.Add(Me.tbarMain)
      Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Menu = Me.mnuMain
      Me.Text = "myCodes Pro"

   End Sub

End Class
