Partial Class frm_DB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlDB As System.Windows.Forms.Panel
    Friend WithEvents dtvDB As Resco.Controls.DetailView
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblDBCaption As System.Windows.Forms.Label
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Items, top to bottom: name, storage location, the encryption check box and the two password
    ''' boxes, which Load and ItemChanged show only while the check box is ticked.
    ''' </summary>
    Private Sub InitializeComponent()
        Dim dtvDB_txtName As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvDB_Delimiter01 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvDB_cbxStorage As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim dtvDB_Delimiter02 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvDB_chkSafe As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim dtvDB_Delimiter03 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvDB_txtPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvDB_Delimiter04 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvDB_txtPasswordRep As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlDB = New System.Windows.Forms.Panel
        Me.dtvDB = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblDBCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlDB.BackColor = System.Drawing.Color.Transparent
        Me.pnlDB.Controls.Add(Me.dtvDB)
        Me.pnlDB.Controls.Add(Me.pnlCaption)
        Me.pnlDB.Size = New System.Drawing.Size(240, 270)
        Me.dtvDB.ForeColor = System.Drawing.SystemColors.ControlText
        dtvDB_txtName.Label = "dtvtxtName"
        dtvDB_txtName.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvDB_txtName.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ' The Safes table holds names of up to 64 characters.
        dtvDB_txtName.MaxLength = 64
        dtvDB_txtName.Name = "dtvtxtName"
        dtvDB_txtName.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_Delimiter01.Height = 4
        dtvDB_Delimiter01.ItemBorder = Resco.Controls.ItemBorder.None
        dtvDB_Delimiter01.Name = "Delimiter01"
        dtvDB_cbxStorage.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        dtvDB_cbxStorage.Label = "dtvcbxStorage"
        dtvDB_cbxStorage.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvDB_cbxStorage.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_cbxStorage.Name = "dtvcbxStorage"
        dtvDB_cbxStorage.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_Delimiter02.Height = 4
        dtvDB_Delimiter02.ItemBorder = Resco.Controls.ItemBorder.None
        dtvDB_Delimiter02.Name = "Delimiter02"
        dtvDB_chkSafe.Checked = True
        dtvDB_chkSafe.Label = "dtvchkSafe"
        dtvDB_chkSafe.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvDB_chkSafe.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_chkSafe.Name = "dtvchkSafe"
        dtvDB_chkSafe.QuickChange = True
        dtvDB_chkSafe.Text = "dtvchkSafe_Text"
        dtvDB_chkSafe.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_chkSafe.ThreeState = False
        dtvDB_Delimiter03.Height = 4
        dtvDB_Delimiter03.ItemBorder = Resco.Controls.ItemBorder.None
        dtvDB_Delimiter03.Name = "Delimiter03"
        dtvDB_txtPassword.Label = "dtvtxtPassword"
        dtvDB_txtPassword.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvDB_txtPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ' 40 characters is the longest password the database engine takes.
        dtvDB_txtPassword.MaxLength = 40
        dtvDB_txtPassword.Name = "dtvtxtPassword"
        dtvDB_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvDB_txtPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_Delimiter04.Height = 4
        dtvDB_Delimiter04.ItemBorder = Resco.Controls.ItemBorder.None
        dtvDB_Delimiter04.Name = "Delimiter04"
        dtvDB_txtPasswordRep.Label = "dtvtxtPasswordRep"
        dtvDB_txtPasswordRep.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvDB_txtPasswordRep.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvDB_txtPasswordRep.MaxLength = 40
        dtvDB_txtPasswordRep.Name = "dtvtxtPasswordRep"
        dtvDB_txtPasswordRep.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvDB_txtPasswordRep.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvDB.Items.Add(dtvDB_txtName)
        Me.dtvDB.Items.Add(dtvDB_Delimiter01)
        Me.dtvDB.Items.Add(dtvDB_cbxStorage)
        Me.dtvDB.Items.Add(dtvDB_Delimiter02)
        Me.dtvDB.Items.Add(dtvDB_chkSafe)
        Me.dtvDB.Items.Add(dtvDB_Delimiter03)
        Me.dtvDB.Items.Add(dtvDB_txtPassword)
        Me.dtvDB.Items.Add(dtvDB_Delimiter04)
        Me.dtvDB.Items.Add(dtvDB_txtPasswordRep)
        Me.dtvDB.LabelWidth = 110
        Me.dtvDB.Location = New System.Drawing.Point(0, 36)
        Me.dtvDB.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblDBCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblDBCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDBCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblDBCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblDBCaption.Text = "lblDBCaption"
        Me.lblDBCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlDB)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
