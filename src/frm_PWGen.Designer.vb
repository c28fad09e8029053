Partial Class frm_PWGen
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlPWGen As System.Windows.Forms.Panel
    Friend WithEvents dtvPWGen As Resco.Controls.DetailView
    Friend WithEvents lblPWGenCaption As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Dim Item1 As Resco.Controls.Item
        Dim Item2 As Resco.Controls.Item
        Dim Item3 As Resco.Controls.Item
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Item1 = New Resco.Controls.Item
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Item2 = New Resco.Controls.Item
        Dim ItemLink1 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Item3 = New Resco.Controls.Item
        Dim ItemLink2 As Resco.Controls.ItemLink = New Resco.Controls.ItemLink
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_PWGen))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlPWGen = New System.Windows.Forms.Panel
        Me.dtvPWGen = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblPWGenCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlPWGen.BackColor = System.Drawing.Color.Transparent
        Me.pnlPWGen.Controls.Add(Me.dtvPWGen)
        Me.pnlPWGen.Controls.Add(Me.pnlCaption)
        Me.pnlPWGen.Size = New System.Drawing.Size(240, 270)
        Me.dtvPWGen.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "dtvcbxDigits"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxDigits"
        ItemComboBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item1.Height = 8
        Item1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox2.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox2.Label = "dtvcbxType"
        ItemComboBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "dtvcbxType"
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Item2.Height = 8
        Item2.ItemBorder = Resco.Controls.ItemBorder.None
        ItemLink1.ButtonLike = True
        ItemLink1.Height = 24
        ItemLink1.ItemBorder = Resco.Controls.ItemBorder.Rounded
        ItemLink1.LabelHeight = 8
        ItemLink1.Name = "dtvlnkGenerate"
        ItemLink1.Style = Resco.Controls.RescoItemStyle.Button
        ItemLink1.Text = "dtvlnkGenerate"
        ItemLink1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Item3.Height = 8
        Item3.ItemBorder = Resco.Controls.ItemBorder.None
        ItemLink2.ButtonLike = True
        ItemLink2.Height = 24
        ItemLink2.ItemBorder = Resco.Controls.ItemBorder.Rounded
        ItemLink2.Label = "dtvlnkPassword"
        ItemLink2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink2.LabelHeight = 16
        ItemLink2.Name = "dtvlnkPassword"
        ItemLink2.Style = Resco.Controls.RescoItemStyle.Button
        ItemLink2.TextFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.dtvPWGen.Items.Add(ItemComboBox1)
        Me.dtvPWGen.Items.Add(Item1)
        Me.dtvPWGen.Items.Add(ItemComboBox2)
        Me.dtvPWGen.Items.Add(Item2)
        Me.dtvPWGen.Items.Add(ItemLink1)
        Me.dtvPWGen.Items.Add(Item3)
        Me.dtvPWGen.Items.Add(ItemLink2)
        Me.dtvPWGen.LabelWidth = 90
        Me.dtvPWGen.Location = New System.Drawing.Point(0, 36)
        Me.dtvPWGen.SeparatorWidth = 1
        Me.dtvPWGen.Size = New System.Drawing.Size(240, 152)
        Me.pnlCaption.Controls.Add(Me.lblPWGenCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblPWGenCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblPWGenCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblPWGenCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblPWGenCaption.Text = "lblPWGenCaption"
        Me.lblPWGenCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlPWGen)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub
End Class
