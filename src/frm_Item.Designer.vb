Partial Public Class frm_Item
    Inherits System.Windows.Forms.Form

    'Form overrides dispose.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents dtvItem As Resco.Controls.DetailView
    Friend WithEvents pnlItem As System.Windows.Forms.Panel
    Friend WithEvents lblItemCaption As System.Windows.Forms.Label
    Friend WithEvents mnuCtx As System.Windows.Forms.ContextMenu
    Friend WithEvents mitCut As System.Windows.Forms.MenuItem
    Friend WithEvents mitCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mitPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mitPWGen As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Item1 As Resco.Controls.Item
        Dim ItemLink1 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim ItemLink2 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Item1 = New Resco.Controls.Item
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Item))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlItem = New System.Windows.Forms.Panel
        Me.dtvItem = New Resco.Controls.DetailView
        Me.mnuCtx = New System.Windows.Forms.ContextMenu
        Me.mitCopy = New System.Windows.Forms.MenuItem
        Me.mitCut = New System.Windows.Forms.MenuItem
        Me.mitPaste = New System.Windows.Forms.MenuItem
        Me.mitPWGen = New System.Windows.Forms.MenuItem
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblItemCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'pnlItem
        '
        Me.pnlItem.BackColor = System.Drawing.Color.Transparent
        Me.pnlItem.Controls.Add(Me.dtvItem)
        Me.pnlItem.Controls.Add(Me.pnlCaption)
        Me.pnlItem.Size = New System.Drawing.Size(240, 270)
        '
        'dtvItem
        '
        Me.dtvItem.ContextMenu = Me.mnuCtx
        Me.dtvItem.ForeColor = System.Drawing.SystemColors.ControlText
        ItemLink1.Label = "dtvlnkCategory"
        ItemLink1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.Name = "dtvlnkCategory"
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink2.Label = "dtvlnkCard"
        ItemLink2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink2.Name = "dtvlnkCard"
        ItemLink2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item1.Height = 8
        Item1.ItemBorder = Resco.Controls.ItemBorder.None
        Me.dtvItem.Items.Add(ItemLink1)
        Me.dtvItem.Items.Add(ItemLink2)
        Me.dtvItem.Items.Add(Item1)
        Me.dtvItem.LabelWidth = 90
        Me.dtvItem.Location = New System.Drawing.Point(0, 36)
        Me.dtvItem.SeparatorWidth = 1
        Me.dtvItem.Size = New System.Drawing.Size(240, 152)
        '
        'mnuCtx
        '
        Me.mnuCtx.MenuItems.Add(Me.mitCopy)
        Me.mnuCtx.MenuItems.Add(Me.mitCut)
        Me.mnuCtx.MenuItems.Add(Me.mitPaste)
        Me.mnuCtx.MenuItems.Add(Me.mitPWGen)
        '
        'mitCopy
        '
        Me.mitCopy.Text = "mitCopy"
        '
        'mitCut
        '
        Me.mitCut.Text = "mitCut"
        '
        'mitPaste
        '
        Me.mitPaste.Text = "mitPaste"
        '
        'mitPWGen
        '
        Me.mitPWGen.Enabled = False
        Me.mitPWGen.Text = "mitPWGen"
        '
        'pnlCaption
        '
        Me.pnlCaption.Controls.Add(Me.lblItemCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        '
        'lblItemCaption
        '
        Me.lblItemCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblItemCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblItemCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblItemCaption.Text = "lblItemCaption"
        Me.lblItemCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_Item
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlItem)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
