Partial Class frm_File
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblFileCaption As System.Windows.Forms.Label
    Friend WithEvents pnlFile As System.Windows.Forms.Panel
    Friend WithEvents pgbRecord As OpenNETCF.Windows.Forms.ProgressBarEx
    Friend WithEvents dlgFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents dtvFile As Resco.Controls.DetailView
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar

    'Required by the Windows Form Designer
    Private Sub InitializeComponent()
        Dim itmItem4 As Resco.Controls.Item
        Dim ItemComboBox1 As New Resco.Controls.ItemComboBox
        itmItem4 = New Resco.Controls.Item
        Dim ItemLink1 As New Resco.Controls.ItemLink
        Dim itmItem5 As Resco.Controls.Item
        itmItem5 = New Resco.Controls.Item
        Dim ItemTextBox1 As New Resco.Controls.ItemTextBox
        Dim ItemTextBox2 As New Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_File))
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.tbarMain = New System.Windows.Forms.ToolBar()
        Me.pnlFile = New System.Windows.Forms.Panel()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblFileCaption = New System.Windows.Forms.Label()
        Me.pgbRecord = New OpenNETCF.Windows.Forms.ProgressBarEx()
        Me.dtvFile = New Resco.Controls.DetailView()
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.dlgFile = New System.Windows.Forms.OpenFileDialog()
        Me.pnlFile.BackColor = System.Drawing.Color.Transparent
        Me.pnlFile.Controls.Add(Me.pnlCaption)
        Me.pnlFile.Controls.Add(Me.pgbRecord)
        Me.pnlFile.Controls.Add(Me.dtvFile)
        Me.pnlFile.Size = New System.Drawing.Size(240, 270)
        Me.pnlCaption.Controls.Add(Me.lblFileCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblFileCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblFileCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblFileCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblFileCaption.Text = "lblFileCaption"
        Me.lblFileCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.pgbRecord.BackColor = System.Drawing.SystemColors.Control
        Me.pgbRecord.BarColor = System.Drawing.SystemColors.Highlight
        Me.pgbRecord.BarGradientColor = System.Drawing.Color.White
        Me.pgbRecord.BorderColor = System.Drawing.Color.Black
        Me.pgbRecord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pgbRecord.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pgbRecord.GradiantDrawmode = OpenNETCF.Windows.Forms.GradiantDrawMode.eDrawHorizontal
        Me.pgbRecord.Location = New System.Drawing.Point(7, 78)
        Me.pgbRecord.Maximum = 60
        Me.pgbRecord.Minimum = 0
        Me.pgbRecord.ProgressBarExStyle = OpenNETCF.Windows.Forms.ProgressBarExStyle.Block
        Me.pgbRecord.ShowPercentValueText = False
        Me.pgbRecord.ShowValueText = False
        Me.pgbRecord.Size = New System.Drawing.Size(226, 18)
        Me.pgbRecord.Step = 60
        Me.pgbRecord.Text = "1,666667%"
        Me.pgbRecord.Value = 1
        Me.pgbRecord.Visible = False
        Me.dtvFile.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "dtvcbxType"
        ItemComboBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "dtvcbxType"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        itmItem4.Height = 0
        itmItem4.ItemBorder = Resco.Controls.ItemBorder.NoBorder
        itmItem4.LabelHeight = 8
        itmItem4.Name = "Delimiter00"
        itmItem4.Style = Resco.Controls.RescoItemStyle.Custom
        ItemLink1.Label = "dtvlnkAction"
        ItemLink1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemLink1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemLink1.Name = "dtvlnkAction"
        ItemLink1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        itmItem5.Height = 0
        itmItem5.ItemBorder = Resco.Controls.ItemBorder.NoBorder
        itmItem5.LabelHeight = 8
        itmItem5.Name = "Delimiter01"
        itmItem5.Style = Resco.Controls.RescoItemStyle.Custom
        ItemTextBox1.Label = "dtvtxtName"
        ItemTextBox1.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 255
        ItemTextBox1.Name = "dtvtxtName"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.Height = 48
        ItemTextBox2.Label = "dtvtxtDescription"
        ItemTextBox2.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MultiLine = True
        ItemTextBox2.Name = "dtvtxtDescription"
        ItemTextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.WordWrap = True
        Me.dtvFile.Items.Add(ItemComboBox1)
        Me.dtvFile.Items.Add(itmItem4)
        Me.dtvFile.Items.Add(ItemLink1)
        Me.dtvFile.Items.Add(itmItem5)
        Me.dtvFile.Items.Add(ItemTextBox1)
        Me.dtvFile.Items.Add(ItemTextBox2)
        Me.dtvFile.LabelWidth = 84
        Me.dtvFile.Location = New System.Drawing.Point(0, 36)
        Me.dtvFile.SeparatorWidth = 4
        Me.dtvFile.Size = New System.Drawing.Size(240, 152)
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlFile)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
