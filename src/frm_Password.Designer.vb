Partial Class frm_Password
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents tbarMain As System.Windows.Forms.ToolBar
    Friend WithEvents pnlPassword As System.Windows.Forms.Panel
    Friend WithEvents dtvPassword As Resco.Controls.DetailView
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblPasswordCaption As System.Windows.Forms.Label
    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Items, top to bottom: the encryption check box, the current password (shown for an
    ''' encrypted safe) and the new password with its repetition (shown while the box is ticked).
    ''' </summary>
    Private Sub InitializeComponent()
        Dim dtvPassword_chkSafe As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim dtvPassword_Delimiter01 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvPassword_txtOldPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvPassword_Delimiter02 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvPassword_txtPassword As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim dtvPassword_Delimiter03 As Resco.Controls.Item = New Resco.Controls.Item
        Dim dtvPassword_txtPasswordRep As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.tbarMain = New System.Windows.Forms.ToolBar
        Me.pnlPassword = New System.Windows.Forms.Panel
        Me.dtvPassword = New Resco.Controls.DetailView
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblPasswordCaption = New System.Windows.Forms.Label
        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlPassword.BackColor = System.Drawing.Color.Transparent
        Me.pnlPassword.Controls.Add(Me.dtvPassword)
        Me.pnlPassword.Controls.Add(Me.pnlCaption)
        Me.pnlPassword.Size = New System.Drawing.Size(240, 270)
        Me.dtvPassword.ForeColor = System.Drawing.SystemColors.ControlText
        dtvPassword_chkSafe.Label = "dtvchkSafe"
        dtvPassword_chkSafe.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvPassword_chkSafe.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvPassword_chkSafe.Name = "dtvchkSafe"
        dtvPassword_chkSafe.QuickChange = True
        dtvPassword_chkSafe.Text = "dtvchkSafe_Text"
        dtvPassword_chkSafe.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvPassword_chkSafe.ThreeState = False
        dtvPassword_Delimiter01.Height = 4
        dtvPassword_Delimiter01.ItemBorder = Resco.Controls.ItemBorder.None
        dtvPassword_Delimiter01.Name = "Delimiter01"
        dtvPassword_txtOldPassword.Label = "dtvtxtOldPassword"
        dtvPassword_txtOldPassword.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvPassword_txtOldPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvPassword_txtOldPassword.MaxLength = 64
        dtvPassword_txtOldPassword.Name = "dtvtxtOldPassword"
        dtvPassword_txtOldPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvPassword_txtOldPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvPassword_Delimiter02.Height = 4
        dtvPassword_Delimiter02.ItemBorder = Resco.Controls.ItemBorder.None
        dtvPassword_Delimiter02.Name = "Delimiter02"
        dtvPassword_txtPassword.Label = "dtvtxtPassword"
        dtvPassword_txtPassword.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvPassword_txtPassword.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ' 40 characters is the longest password the database engine takes.
        dtvPassword_txtPassword.MaxLength = 40
        dtvPassword_txtPassword.Name = "dtvtxtPassword"
        dtvPassword_txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvPassword_txtPassword.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvPassword_Delimiter03.Height = 4
        dtvPassword_Delimiter03.ItemBorder = Resco.Controls.ItemBorder.None
        dtvPassword_Delimiter03.Name = "Delimiter03"
        dtvPassword_txtPasswordRep.Label = "dtvtxtPasswordRep"
        dtvPassword_txtPasswordRep.LabelAlignment = System.Windows.Forms.HorizontalAlignment.Left
        dtvPassword_txtPasswordRep.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        dtvPassword_txtPasswordRep.MaxLength = 40
        dtvPassword_txtPasswordRep.Name = "dtvtxtPasswordRep"
        dtvPassword_txtPasswordRep.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        dtvPassword_txtPasswordRep.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtvPassword.Items.Add(dtvPassword_chkSafe)
        Me.dtvPassword.Items.Add(dtvPassword_Delimiter01)
        Me.dtvPassword.Items.Add(dtvPassword_txtOldPassword)
        Me.dtvPassword.Items.Add(dtvPassword_Delimiter02)
        Me.dtvPassword.Items.Add(dtvPassword_txtPassword)
        Me.dtvPassword.Items.Add(dtvPassword_Delimiter03)
        Me.dtvPassword.Items.Add(dtvPassword_txtPasswordRep)
        Me.dtvPassword.LabelWidth = 110
        Me.dtvPassword.Location = New System.Drawing.Point(0, 36)
        Me.dtvPassword.Size = New System.Drawing.Size(240, 236)
        Me.pnlCaption.Controls.Add(Me.lblPasswordCaption)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 2)
        Me.pnlCaption.Size = New System.Drawing.Size(240, 32)
        Me.lblPasswordCaption.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblPasswordCaption.Location = New System.Drawing.Point(2, 8)
        Me.lblPasswordCaption.Size = New System.Drawing.Size(236, 20)
        Me.lblPasswordCaption.Text = "lblPasswordCaption"
        Me.lblPasswordCaption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ClientSize = New System.Drawing.Size(490, 433)
        Me.Controls.Add(Me.pnlPassword)
        Me.Controls.Add(Me.tbarMain)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.mnuMain
        Me.Text = "myCodes Pro"

    End Sub

#End Region

End Class
