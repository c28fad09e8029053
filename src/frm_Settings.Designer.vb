Imports Resco.Controls

Partial Class frm_Settings
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents dtvSettings As Resco.Controls.DetailView
    Friend WithEvents lblSettingsCaption As System.Windows.Forms.Label
    Friend WithEvents dtvSafeMode As Resco.Controls.DetailView

    Private Sub InitializeComponent()
        Dim dtvSafeMode_lblSafeMode As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvSafeMode_Delimiter01 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSafeMode_txtPass As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvSettings_chkSafeMode As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim dtvSettings_Delimiter01 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSettings_txtPass As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvSettings_Delimiter02 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSettings_txtPassRep As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvSettings_Delimiter03 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSettings_cbxIdleTime As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvSettings_Delimiter04 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSettings_cbxDefaultStorage As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvSettings_Delimiter05 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSettings_chkEnableSound As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim dtvSettings_Delimiter06 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvSettings_cbxFontsize As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Settings))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlSettings = New System.Windows.Forms.Panel
        Me.dtvSafeMode = New Resco.Controls.DetailView
        Me.dtvSettings = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblSettingsCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlSettings.BackColor = System.Drawing.Color.Transparent
        Me.pnlSettings.Controls.Add(Me.dtvSafeMode)
        Me.pnlSettings.Controls.Add(Me.dtvSettings)
        Me.pnlSettings.Controls.Add(Me.pnlCaption)
        Me.pnlSettings.Size = New System.Drawing.Size(240, 270)
        Me.dtvSafeMode.ForeColor = System.Drawing.SystemColors.ControlText
        dtvSafeMode_lblSafeMode.Enabled = False
        dtvSafeMode_lblSafeMode.Height = 0
        dtvSafeMode_lblSafeMode.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSafeMode_lblSafeMode.Label = "dtvlblSafeMode"
        dtvSafeMode_lblSafeMode.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSafeMode_lblSafeMode.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSafeMode_lblSafeMode.LabelHeight = 64
        dtvSafeMode_lblSafeMode.MultiLine = True
        dtvSafeMode_lblSafeMode.Name = "dtvlblSafeMode"
        dtvSafeMode_lblSafeMode.Style = Resco.Controls.RescoItemStyle.Placeholder
        dtvSafeMode_lblSafeMode.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSafeMode_lblSafeMode.WordWrap = True
        dtvSafeMode_Delimiter01.Height = 4
        dtvSafeMode_Delimiter01.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSafeMode_Delimiter01.Name = "Delimiter01"
        dtvSafeMode_txtPass.Label = "dtvtxtPass"
        dtvSafeMode_txtPass.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSafeMode_txtPass.MaxLength = 16
        dtvSafeMode_txtPass.Name = "dtvtxtPass"
        dtvSafeMode_txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvSafeMode_txtPass.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvSafeMode.Items.Add(dtvSafeMode_lblSafeMode)
        Me.dtvSafeMode.Items.Add(dtvSafeMode_Delimiter01)
        Me.dtvSafeMode.Items.Add(dtvSafeMode_txtPass)
        Me.dtvSafeMode.LabelWidth = 80
        Me.dtvSafeMode.Location = New System.Drawing.Point(248, 36)
        Me.dtvSafeMode.Size = New System.Drawing.Size(240, 236)
        Me.dtvSafeMode.Visible = False
        Me.dtvSettings.ForeColor = System.Drawing.SystemColors.ControlText
        dtvSettings_chkSafeMode.Checked = True
        dtvSettings_chkSafeMode.Label = "dtvchkSafeMode"
        dtvSettings_chkSafeMode.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_chkSafeMode.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_chkSafeMode.Name = "dtvchkSafeMode"
        dtvSettings_chkSafeMode.QuickChange = True
        dtvSettings_chkSafeMode.Text = "dtvchkSafeMode_Text"
        dtvSettings_chkSafeMode.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_chkSafeMode.ThreeState = False
        dtvSettings_Delimiter01.Height = 4
        dtvSettings_Delimiter01.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSettings_Delimiter01.Name = "Delimiter01"
        dtvSettings_txtPass.Label = "dtvtxtPass"
        dtvSettings_txtPass.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_txtPass.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_txtPass.MaxLength = 16
        dtvSettings_txtPass.Name = "dtvtxtPass"
        dtvSettings_txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvSettings_txtPass.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_Delimiter02.Height = 4
        dtvSettings_Delimiter02.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSettings_Delimiter02.Name = "Delimiter02"
        dtvSettings_txtPassRep.Label = "dtvtxtPassRep"
        dtvSettings_txtPassRep.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_txtPassRep.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_txtPassRep.MaxLength = 16
        dtvSettings_txtPassRep.Name = "dtvtxtPassRep"
        dtvSettings_txtPassRep.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvSettings_txtPassRep.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_Delimiter03.Height = 12
        dtvSettings_Delimiter03.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSettings_cbxIdleTime.DropDownStyle = Resco.Controls.RescoComboBoxStyle.List
        dtvSettings_cbxIdleTime.Label = "dtvcbxIdleTime"
        dtvSettings_cbxIdleTime.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_cbxIdleTime.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_cbxIdleTime.Name = "dtvcbxIdleTime"
        dtvSettings_cbxIdleTime.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_Delimiter04.Height = 12
        dtvSettings_Delimiter04.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSettings_cbxDefaultStorage.DropDownStyle = Resco.Controls.RescoComboBoxStyle.List
        dtvSettings_cbxDefaultStorage.Label = "dtvcbxDefaultStogare"
        dtvSettings_cbxDefaultStorage.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_cbxDefaultStorage.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_cbxDefaultStorage.Name = "dtvcbxDefaultStorage"
        dtvSettings_cbxDefaultStorage.StringData = New String(-1) {}
        dtvSettings_cbxDefaultStorage.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_Delimiter05.Height = 12
        dtvSettings_Delimiter05.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSettings_chkEnableSound.Checked = True
        dtvSettings_chkEnableSound.Label = "dtvchkEnableSound"
        dtvSettings_chkEnableSound.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_chkEnableSound.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_chkEnableSound.Name = "dtvchkEnableSound"
        dtvSettings_chkEnableSound.QuickChange = True
        dtvSettings_chkEnableSound.Text = "dtvchkEnableSound_Text"
        dtvSettings_chkEnableSound.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_chkEnableSound.ThreeState = False
        dtvSettings_Delimiter06.Height = 12
        dtvSettings_Delimiter06.ItemBorder = Resco.Controls.ItemBorder.None
        dtvSettings_cbxFontsize.DropDownStyle = Resco.Controls.RescoComboBoxStyle.List
        dtvSettings_cbxFontsize.Label = "dtvcbxFontsize"
        dtvSettings_cbxFontsize.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvSettings_cbxFontsize.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvSettings_cbxFontsize.Name = "dtvcbxFontsize"
        dtvSettings_cbxFontsize.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvSettings.Items.Add(dtvSettings_chkSafeMode)
        Me.dtvSettings.Items.Add(dtvSettings_Delimiter01)
        Me.dtvSettings.Items.Add(dtvSettings_txtPass)
        Me.dtvSettings.Items.Add(dtvSettings_Delimiter02)
        Me.dtvSettings.Items.Add(dtvSettings_txtPassRep)
        Me.dtvSettings.Items.Add(dtvSettings_Delimiter03)
        Me.dtvSettings.Items.Add(dtvSettings_cbxIdleTime)
        Me.dtvSettings.Items.Add(dtvSettings_Delimiter04)
        Me.dtvSettings.Items.Add(dtvSettings_cbxDefaultStorage)
        Me.dtvSettings.Items.Add(dtvSettings_Delimiter05)
        Me.dtvSettings.Items.Add(dtvSettings_chkEnableSound)
        Me.dtvSettings.Items.Add(dtvSettings_Delimiter06)
        Me.dtvSettings.Items.Add(dtvSettings_cbxFontsize)
        Me.dtvSettings.LabelWidth = 80
        Me.dtvSettings.Location = New System.Drawing.Point(0, 36)
        Me.dtvSettings.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblSettingsCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblSettingsCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSettingsCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblSettingsCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblSettingsCaption.Text = "lblSettingsCaption"
        Me.lblSettingsCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 410)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

End Class
