Partial Class frm_Maintenance
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlMaintenance As System.Windows.Forms.Panel
    Friend WithEvents dtvMaintenance As Resco.Controls.DetailView
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblMaintenanceCaption As System.Windows.Forms.Label
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Items, top to bottom: the action, then the safe and its password (compact), the location,
    ''' the backup file to restore and the name of a new backup. ItemChanged shows the ones the
    ''' chosen action needs.
    ''' </summary>
    Private Sub InitializeComponent()
        Dim dtvMaintenance_cbxAction As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvMaintenance_Delimiter01 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvMaintenance_cbxSafe As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvMaintenance_Delimiter02 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvMaintenance_txtPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvMaintenance_cbxLocation As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvMaintenance_Delimiter03 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvMaintenance_cbxFile As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvMaintenance_txtFileName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlMaintenance = New System.Windows.Forms.Panel
        Me.dtvMaintenance = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblMaintenanceCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlMaintenance.BackColor = System.Drawing.Color.Transparent
        Me.pnlMaintenance.Controls.Add(Me.dtvMaintenance)
        Me.pnlMaintenance.Controls.Add(Me.pnlCaption)
        Me.pnlMaintenance.Size = New System.Drawing.Size(240, 270)
        Me.dtvMaintenance.ForeColor = System.Drawing.SystemColors.ControlText
        dtvMaintenance_cbxAction.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvMaintenance_cbxAction.Label = "dtvcbxAction"
        dtvMaintenance_cbxAction.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvMaintenance_cbxAction.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_cbxAction.Name = "dtvcbxAction"
        dtvMaintenance_cbxAction.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_Delimiter01.Height = 12
        dtvMaintenance_Delimiter01.ItemBorder = Resco.Controls.ItemBorder.None
        dtvMaintenance_Delimiter01.Name = "Delimiter01"
        dtvMaintenance_cbxSafe.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvMaintenance_cbxSafe.Label = "dtvcbxSafe"
        dtvMaintenance_cbxSafe.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvMaintenance_cbxSafe.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_cbxSafe.Name = "dtvcbxSafe"
        dtvMaintenance_cbxSafe.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_Delimiter02.Height = 4
        dtvMaintenance_Delimiter02.ItemBorder = Resco.Controls.ItemBorder.None
        dtvMaintenance_Delimiter02.Name = "Delimiter02"
        dtvMaintenance_txtPassword.Label = "dtvtxtPassword"
        dtvMaintenance_txtPassword.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvMaintenance_txtPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_txtPassword.MaxLength = 64
        dtvMaintenance_txtPassword.Name = "dtvtxtPassword"
        dtvMaintenance_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvMaintenance_txtPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_cbxLocation.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvMaintenance_cbxLocation.Label = "dtvcbxLocation"
        dtvMaintenance_cbxLocation.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvMaintenance_cbxLocation.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_cbxLocation.Name = "dtvcbxLocation"
        dtvMaintenance_cbxLocation.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_Delimiter03.Height = 4
        dtvMaintenance_Delimiter03.ItemBorder = Resco.Controls.ItemBorder.None
        dtvMaintenance_Delimiter03.Name = "Delimiter03"
        dtvMaintenance_cbxFile.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvMaintenance_cbxFile.Label = "dtvcbxFile"
        dtvMaintenance_cbxFile.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvMaintenance_cbxFile.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_cbxFile.Name = "dtvcbxFile"
        dtvMaintenance_cbxFile.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_txtFileName.Label = "dtvtxtFileName"
        dtvMaintenance_txtFileName.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvMaintenance_txtFileName.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvMaintenance_txtFileName.MaxLength = 128
        dtvMaintenance_txtFileName.Name = "dtvtxtFileName"
        dtvMaintenance_txtFileName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_cbxAction)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_Delimiter01)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_cbxSafe)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_Delimiter02)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_txtPassword)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_cbxLocation)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_Delimiter03)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_cbxFile)
        Me.dtvMaintenance.Items.Add(dtvMaintenance_txtFileName)
        Me.dtvMaintenance.LabelWidth = 80
        Me.dtvMaintenance.Location = New System.Drawing.Point(0, 36)
        Me.dtvMaintenance.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblMaintenanceCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblMaintenanceCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblMaintenanceCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblMaintenanceCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblMaintenanceCaption.Text = "lblMaintenanceCaption"
        Me.lblMaintenanceCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlMaintenance)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
