Imports Microsoft.WindowsCE.Forms
Partial Class frm_Lock
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As InputPanel
    Friend WithEvents pnlLock As System.Windows.Forms.Panel
    Friend WithEvents dtvLock As Resco.Controls.DetailView
    Friend WithEvents lblLockCaption As System.Windows.Forms.Label
    Friend WithEvents cmdLogIn As OpenNETCF.Windows.Forms.ButtonEx
    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim ItmBrd1 As Resco.Controls.Item
        Dim dtvlblIntro As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItmBrd1 = New Resco.Controls.Item
        Dim dtvtxtPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Lock))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlLock = New System.Windows.Forms.Panel
        Me.dtvLock = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblLockCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.cmdLogIn = New OpenNETCF.Windows.Forms.ButtonEx
        'pnlLock
        Me.pnlLock.BackColor = System.Drawing.Color.Transparent
        Me.pnlLock.Controls.Add(Me.dtvLock)
        Me.pnlLock.Controls.Add(Me.pnlCaption)
        Me.pnlLock.Size = New System.Drawing.Size(240, 270)
        'dtvLock
        Me.dtvLock.ForeColor = System.Drawing.SystemColors.ControlText
        ' 
        'dtvlblIntro
        ' 
        dtvlblIntro.Height = 0
        dtvlblIntro.ItemBorder = Resco.Controls.ItemBorder.None
        dtvlblIntro.Label = "dtvlblIntro"
        dtvlblIntro.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvlblIntro.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlblIntro.LabelHeight = 64
        dtvlblIntro.MultiLine = True
        dtvlblIntro.Name = "dtvlblIntro"
        dtvlblIntro.Style = Resco.Controls.RescoItemStyle.Line
        dtvlblIntro.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvlblIntro.WordWrap = True
        ' 
        'ItmBrd1
        ' 
        ItmBrd1.Height = 12
        ItmBrd1.ItemBorder = Resco.Controls.ItemBorder.None
        ' 
        'dtvtxtPassword
        ' 
        dtvtxtPassword.Label = "dtvtxtPassword"
        dtvtxtPassword.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPassword.MaxLength = 64
        dtvtxtPassword.Name = "dtvtxtPassword"
        dtvtxtPassword.PasswordChar = "*"c
        dtvtxtPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvLock.Items.Add(dtvlblIntro)
        Me.dtvLock.Items.Add(ItmBrd1)
        Me.dtvLock.Items.Add(dtvtxtPassword)
        Me.dtvLock.LabelWidth = 80
        Me.dtvLock.Location = New System.Drawing.Point(0, 36)
        Me.dtvLock.Size = New System.Drawing.Size(240, 236)
        'pnlCaption
        Me.pnlCaption.Controls.Add(Me.lblLockCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        'lblLockCaption
        Me.lblLockCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblLockCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblLockCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblLockCaption.Text = "lblLockCaption"
        Me.lblLockCaption.TextAlign = System.Drawing.ContentAlignment.TopRight
        'cmdLogIn
        Me.cmdLogIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdLogIn.Enabled = False
        Me.cmdLogIn.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdLogIn.Location = New System.Drawing.Point(122, 136)
        Me.cmdLogIn.Size = New System.Drawing.Size(112, 24)
        Me.cmdLogIn.Text = "cmdLogIn"
        'frm_Lock
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.cmdLogIn)
        Me.Controls.Add(Me.pnlLock)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro - Locked"
    End Sub
End Class
