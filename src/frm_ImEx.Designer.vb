Partial Class frm_ImEx
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtvImEx As Resco.Controls.DetailView
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblImExCaption As System.Windows.Forms.Label
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlImEx As System.Windows.Forms.Panel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Dim dtvcbxAction As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvItemSep1 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvcbxType As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvtxtPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvItemSep3 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvcbxLocation As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvItemSep2 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvcbxFile As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvtxtFileName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ResourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_ImEx))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlImEx = New System.Windows.Forms.Panel
        Me.dtvImEx = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblImExCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlImEx.BackColor = System.Drawing.Color.Transparent
        Me.pnlImEx.Controls.Add(Me.dtvImEx)
        Me.pnlImEx.Controls.Add(Me.pnlCaption)
        Me.pnlImEx.Size = New System.Drawing.Size(240, 270)
        Me.dtvImEx.ForeColor = System.Drawing.SystemColors.ControlText
        dtvcbxAction.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxAction.Label = "dtvcbxAction"
        dtvcbxAction.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxAction.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxAction.Name = "dtvcbxAction"
        dtvcbxAction.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvItemSep1.Height = 8
        dtvItemSep1.ItemBorder = Resco.Controls.ItemBorder.None
        dtvcbxType.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxType.Label = "dtvcbxType"
        dtvcbxType.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxType.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxType.Name = "dtvcbxType"
        dtvcbxType.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)

        dtvtxtPassword.Label = "dtvtxtPassword"
        dtvtxtPassword.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtPassword.Name = "dtvtxtPassword"
        dtvtxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvtxtPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvItemSep3.Height = 8
        dtvItemSep3.ItemBorder = Resco.Controls.ItemBorder.None

        dtvcbxLocation.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxLocation.Label = "dtvcbxLocation"
        dtvcbxLocation.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxLocation.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxLocation.Name = "dtvcbxLocation"
        dtvcbxLocation.StringData = New String(-1) {}
        dtvcbxLocation.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvItemSep2.Height = 4
        dtvItemSep2.ItemBorder = Resco.Controls.ItemBorder.None

        dtvcbxFile.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvcbxFile.Label = "dtvcbxFile"
        dtvcbxFile.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvcbxFile.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvcbxFile.Name = "dtvcbxFile"
        dtvcbxFile.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtFileName.Label = "dtvtxtFileName"
        dtvtxtFileName.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvtxtFileName.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvtxtFileName.MaxLength = 128
        dtvtxtFileName.Name = "dtvtxtFileName"
        dtvtxtFileName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvImEx.Items.Add(dtvcbxAction)
        Me.dtvImEx.Items.Add(dtvItemSep1)
        Me.dtvImEx.Items.Add(dtvcbxType)
        Me.dtvImEx.Items.Add(dtvtxtPassword)
        Me.dtvImEx.Items.Add(dtvItemSep3)
        Me.dtvImEx.Items.Add(dtvcbxLocation)
        Me.dtvImEx.Items.Add(dtvItemSep2)
        Me.dtvImEx.Items.Add(dtvcbxFile)
        Me.dtvImEx.Items.Add(dtvtxtFileName)
        Me.dtvImEx.LabelWidth = 80
        Me.dtvImEx.Location = New System.Drawing.Point(0, 36)
        Me.dtvImEx.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblImExCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblImExCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblImExCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblImExCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblImExCaption.Text = "lblImExCaption"
        Me.lblImExCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlImEx)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(ResourceManager.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"
    End Sub

End Class
