Partial Class frm_CardImEx
    Inherits System.Windows.Forms.Form

#Region "Vom Windows Form Designer generierter Code "

    'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlCardImEx As System.Windows.Forms.Panel
    Friend WithEvents dtvCardImEx As Resco.Controls.DetailView
    Friend WithEvents lblCardImExCaption As System.Windows.Forms.Label
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Sie kann mit dem Windows Form-Designer bearbeitet werden.
    'Bearbeiten Sie sie nicht mit dem Code-Editor.
    Private Sub InitializeComponent()
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim Item6 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim Item7 As Resco.Controls.Item = New Resco.Controls.Item
        Dim ItemComboBox3 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_CardImEx))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlCardImEx = New System.Windows.Forms.Panel
        Me.dtvCardImEx = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblCardImExCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlCardImEx.BackColor = System.Drawing.Color.Transparent
        Me.pnlCardImEx.Controls.Add(Me.dtvCardImEx)
        Me.pnlCardImEx.Controls.Add(Me.pnlCaption)
        Me.pnlCardImEx.Size = New System.Drawing.Size(240, 270)
        Me.dtvCardImEx.ForeColor = System.Drawing.SystemColors.ControlText
        '
        'ItemComboBox1
        '
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "dtvcbxAction"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxAction"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        '
        'Item6
        '
        Item6.Height = 12
        Item6.ItemBorder = Resco.Controls.ItemBorder.None
        '
        'ItemComboBox2
        '
        ItemComboBox2.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox2.Label = "dtvcbxLocation"
        ItemComboBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "dtvcbxLocation"
        ItemComboBox2.StringData = New String(-1) {}
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        '
        'Item7
        '
        Item7.Height = 4
        Item7.ItemBorder = Resco.Controls.ItemBorder.None
        '
        'ItemComboBox3
        '
        ItemComboBox3.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox3.Label = "dtvcbxFile"
        ItemComboBox3.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox3.Name = "dtvcbxFile"
        ItemComboBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        '
        'ItemTextBox1
        '
        ItemTextBox1.Label = "dtvtxtFileName"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 128
        ItemTextBox1.Name = "dtvtxtFileName"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        '
        'dtvCardImEx
        '
        Me.dtvCardImEx.Items.Add(ItemComboBox1)
        Me.dtvCardImEx.Items.Add(Item6)
        Me.dtvCardImEx.Items.Add(ItemComboBox2)
        Me.dtvCardImEx.Items.Add(Item7)
        Me.dtvCardImEx.Items.Add(ItemComboBox3)
        Me.dtvCardImEx.Items.Add(ItemTextBox1)
        Me.dtvCardImEx.LabelWidth = 80
        Me.dtvCardImEx.Location = New System.Drawing.Point(0, 36)
        Me.dtvCardImEx.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblCardImExCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblCardImExCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCardImExCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblCardImExCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblCardImExCaption.Text = "lblCardImExCaption"
        Me.lblCardImExCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frm_CardImEx
        '
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlCardImEx)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
