Imports System.Reflection
Public Class frm_Info
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

#End Region

#Region " Member "

    ''' <summary>
    ''' Toolbar layout chosen by the caller; it is kept until Load passes it to FillToolBar, so
    ''' changing it after Load has no effect.
    ''' </summary>
    Dim ToolBarType As myCodes.TBARTYPE
#End Region

#Region " Init "

    ''' <summary>
    ''' Chains to the parameterless constructor first so InitializeComponent has built the controls
    ''' before the toolbar type is stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As myCodes.TBARTYPE)
        MyClass.New()

        Me.ToolBarType = ToolBarType

    End Sub

#End Region

#Region " Lock Handler "

    ''' <summary>
    ''' Hooked to myCodes.Locked in Load; hiding the whole panel hides owner, licence key and logo
    ''' at once while the toolbar stays usable.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.pnlInfo.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of LockScreen, hooked to myCodes.UnLocked, restoring the panel that LockScreen
    ''' hid.
    ''' </summary>
    Private Sub UnlockScreen()
        Try
            Me.pnlInfo.Visible = True
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Event Handler dtvLicenseKey "

    ''' <summary>
    ''' The input panel is switched on only when the key field gets focus, and Closing switches it
    ''' off again on every path that lets the form close.
    ''' </summary>
    Private Sub dtvLicenseKey_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLicenseKey.ItemGotFocus
        'Enable sipMain
        If Not (sipMain.Enabled) Then
            sipMain.Enabled = True
        End If

    End Sub

#End Region

#Region " Event Handler Form "

    ''' <summary>
    ''' Checks run in a fixed order: a locked program blocks closing before any licence work, and
    ''' only a result other than Cancel, such as the OK set by the toolbar, reaches registration.
    ''' </summary>
    Private Sub frm_Info_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Programm gesperrt?
        If Not (clsSafe Is Nothing) Then
            If (clsSafe.LOCKED) Then
                SoundHint(SOUNDTYPE.DISABLED)
                e.Cancel = True
                Exit Sub
            End If
        End If

        'Register/UnRegister program
        If (Me.DialogResult <> DialogResult.Cancel) Then
            Cursor.Current = Cursors.WaitCursor
            ' A typed key always replaces the current registration: UnRegister runs before every
            ' Register attempt, whether or not that attempt succeeds.
            If dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text <> "" Then
                License.UnRegister()
                If Not (License.Register(dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text)) Then
                    MessageBox.Show(intLT.getMessage("msgErr_WrongLicense"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvLicenseKey.Items.Item("dtvtxtLicenseKey").SetFocus()
                    ' Selecting from 0 over the full length, e.g. all 20 characters of a
                    ' 20-character key, lets the user overtype the rejected key directly.
                    CType(CType(dtvLicenseKey.Items.Item("dtvtxtLicenseKey"), Resco.Controls.ItemTextBox), Resco.Controls.ItemTextBox).SelectionStart = 0
                    CType(CType(dtvLicenseKey.Items.Item("dtvtxtLicenseKey"), Resco.Controls.ItemTextBox), Resco.Controls.ItemTextBox).SelectionLength = (dtvLicenseKey.Items.Item("dtvtxtLicenseKey").Text.Length())
                ElseIf sipMain.Enabled Then
                    sipMain.Enabled = False
                End If
            Else
                ' With an empty field the form closes only if a registration already exists;
                ' otherwise the user is told to enter a key and kept on the form.
                If Not (License.REGISTERED) Then
                    MessageBox.Show(intLT.getMessage("msgInf_NoLicenseKey"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    dtvLicenseKey.Items.Item("dtvtxtLicenseKey").SetFocus()
                End If
            End If
            Cursor.Current = Cursors.Default
        ElseIf sipMain.Enabled Then
            sipMain.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Builds the display once per showing: lock events, colours, licence texts, version line and
    ''' toolbar buttons.
    ''' </summary>
    Private Sub frm_Info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strAssemblyName As String
        Dim strName() As String

        Cursor.Current = Cursors.WaitCursor

        'Register events for Locking/Unlocking program
        If Not (clsSafe Is Nothing) Then
            AddHandler myCodes.Locked, AddressOf Me.LockScreen
            AddHandler myCodes.UnLocked, AddressOf Me.UnlockScreen
        End If

        'Set pannel's backcolor to background color
        Me.BackColor = myCodes.wkBackColor
        Me.pnlInfo.BackColor = myCodes.wkBackColor
        Me.HR_Info.BackColor = myCodes.wkMenuColor
        Me.dtvLicenseKey.BackColor = myCodes.wkBackColor

        'Fake transparency for Logo
        Me.pbxLogo.Image = myCodes.FakeTransparency(Me.pbxLogo.Image, Me.pnlInfo.BackColor)

        'Show license information
        If Not (License.REGISTERED) Then
            ' Unregistered layout keeps the owner name below the 56-pixel-high info label and
            ' shows the key row at y 86 to 88.
            Me.lblOwnerName.Location = New Point(8, 59)
            Me.lblLicenseKey.Visible = True
            Me.dtvLicenseKey.Visible = True
            Me.lblLicenseInfo.Text = intLT.getMessage("lbl_FillLicense")
            If License.OWNER_NAME = "" Then
                Me.lblOwnerName.ForeColor = Color.Red
                Me.lblOwnerName.Text = intLT.getMessage("msg_NoOwnerName")
            Else
                Me.lblOwnerName.ForeColor = Color.Black
                Me.lblOwnerName.Text = License.OWNER_NAME
            End If
            Me.lblLicenseKey.Text = intLT.getMessage("lbl_LicenseKey")
        Else
            ' Registered layout moves the owner name up to y 24 and hides the key row, so Closing
            ' finds an empty key field and lets the form close.
            Me.lblOwnerName.Location = New Point(8, 24)
            Me.lblLicenseInfo.Text = intLT.getMessage("lbl_Registered")
            Me.lblOwnerName.ForeColor = Color.Black
            Me.lblOwnerName.Text = License.OWNER_NAME
            Me.lblLicenseKey.Visible = False
            Me.dtvLicenseKey.Visible = False
        End If

        'convert Version number to culture
        strAssemblyName = Assembly.GetExecutingAssembly().FullName
        strName = strAssemblyName.Split(",")
        Me.lblVersNr.Text = strName(1) & " " & System.Globalization.CultureInfo.CurrentCulture.ToString()
        'Show ToolBarButtons
        FillToolBar(Me.tbarMain, Me.ToolBarType)

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub frm_Info_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Portrait, height greater than width, gets the full 240 by 270 panel with the logo at y
        ' 144 to 248 and the version below it at y 248.
        If Me.Height > Me.Width Then
            Me.pnlInfo.Size = New System.Drawing.Size(240, 270)
            Me.pnlInfo.Location = New Point(0, 0)
            Me.pbxLogo.Visible = True
            Me.lblVersNr.Location = New Point(16, 248)
        Else
            ' Landscape shrinks the panel to 188 high, shifts it 40 pixels right and hides the
            ' logo, so the version moves up to y 148 and ends at 168, inside the panel.
            Me.pnlInfo.Size = New System.Drawing.Size(240, 188)
            Me.pnlInfo.Location = New Point(40, 0)
            Me.pbxLogo.Visible = False
            Me.lblVersNr.Location = New Point(16, 148)
        End If
    End Sub

#End Region

#Region " Event Handler tbarMain "

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by image index, not position: 6 OK, 3 or 5 Cancel, 0 Help, 2
        ' Lock; setting DialogResult closes the dialog and so runs Closing.
        Select Case e.Button.ImageIndex
            Case TBARITEM.OK
                Me.DialogResult = DialogResult.OK
            Case TBARITEM.BACK, TBARITEM.CANCEL
                Me.DialogResult = DialogResult.Cancel
            ' Afterwards the help button is unpushed by its position, Buttons(2), which is
            ' separate from the image indexes used here.
            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                'Play Sound
                SoundHint(SOUNDTYPE.MENUOPEN)
                'show help
                If Not (clsSafe Is Nothing) Then
                    ' With SAFE set, help lists six topics including the lock button and gets the
                    ' layout with lock; otherwise it lists five topics.
                    If clsSafe.SAFE Then
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_Info1", "Help_Info2", "Help_Info3", "Help_cmdCancel", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                    Else
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Info1", "Help_Info2", "Help_Info3", "Help_cmdCancel", "Help_cmdHelp"}, False, False)
                    End If
                Else
                    myCodes.ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_Info1", "Help_Info2", "Help_Info3", "Help_cmdCancel", "Help_cmdHelp"}, False, False)
                End If
                'help shown > unpush help button
                Me.tbarMain.Buttons(2).Pushed = False
            ' Any image index not listed here falls through the Select without action.
            Case TBARITEM.LOCK
                Lock()
        End Select
    End Sub

#End Region

End Class
