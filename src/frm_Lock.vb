Option Strict On
Option Explicit On 

Imports Resco.Controls
Imports System.ComponentModel
Public Class frm_Lock

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Prepares the form before it is shown: texts and colours come from the settings, the password
    ''' field is emptied and focused, and the OK toolbar button is disabled. Login stays impossible
    ''' until dtvLock_ItemChanged sees typed text, and cmdLogIn already starts disabled in the
    ''' designer.
    ''' </summary>
    Private Sub frm_Lock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Setup log-in button
        Me.cmdLogIn.Image = frmLogIn.limgSmall.Images(4)
        Me.cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        ' Load texts
        LoadText()
        LoadColors()
        ' Clear the text
        Me.dtvLock.Items("dtvtxtPassword").Text = ""
        'set focus on password
        Me.dtvLock.Items("dtvtxtPassword").SetFocus()
        ' Setup toolbar
        FillToolBar(Me.tbarMain, TBARTYPE.CANCELOKHELP)
        ' Clear the text
        Me.dtvLock.Items("dtvtxtPassword").Text = ""
        'set focus on password
        Me.dtvLock.Items("dtvtxtPassword").SetFocus()
        ' Disable OK-Button
        Me.tbarMain.Buttons(1).Enabled = False
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' The caption panel takes wkMenuColor and everything else takes wkBackColor, so the lock
    ''' screen follows the colour settings.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlLock.BackColor = wkBackColor
        Me.dtvLock.BackColor = wkBackColor
    End Sub
    Private Sub LoadText()
        With intLT
            Me.lblLockCaption.Text = .getMessage("lblLockCaption")
            ' The intro message is a format string, and its placeholder receives the value
            ' returned by clsSettings.SafeGetActive().
            Me.dtvLock.Items("dtvlblIntro").Label = String.Format(.getMessage("dtvLocklblIntro"), clsSettings.SafeGetActive())
            Me.dtvLock.Items("dtvtxtPassword").Label = .getMessage("dtvLocktxtPassword")
            Me.cmdLogIn.Text = .getMessage("cmdLogIn")
        End With
    End Sub


    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by image index, not by position, so these cases depend on the
        ' images FillToolBar gives TBARTYPE.CANCELOKHELP.
        Select Case e.Button.ImageIndex
            ' Setting DialogResult closes the modal form and raises frm_Lock_Closing, where the
            ' password is actually checked.
            Case TBARITEM.CANCEL ' Cancel Button
                ' - Close without OK
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBARITEM.OK ' OK Button
                ' - Close with OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case TBARITEM.HELP ' Help Button
                ' - Open Helptext
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ShowHelp( _
                    Nothing, _
                    frmLogIn.limgSmall, _
                    TBARTYPE.CANCELOKHELP, _
                    "lblHelpCaption", _
                    New String() {"Help_Lock1", "Help_Lock2", "Help_Lock3", "Help_cmdHelp"}, _
                    False, _
                    False)
                ' Turn helpbutton off
                Me.tbarMain.Buttons(2).Pushed = False
        End Select
    End Sub

    ''' <summary>
    ''' Shows the soft input panel while any dtvLock item has focus and hides it when focus leaves,
    ''' so the keyboard appears only for typing.
    ''' </summary>
    Private Sub dtvLock_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLock.ItemGotFocus
        If Me.sipMain.Enabled = False Then
            Me.sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvLock_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLock.ItemLostFocus
        If Me.sipMain.Enabled = True Then
            Me.sipMain.Enabled = False
        End If
    End Sub

    Private Sub dtvLock_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLock.ItemChanged
        Select Case e.Name
            Case "dtvtxtPassword"
                ' Both login paths switch together and only on a non-empty password, which keeps
                ' them in step with the empty check in frm_Lock_Closing.
                If e.item.Text = "" Then
                    Me.cmdLogIn.Enabled = False
                    Me.tbarMain.Buttons(1).Enabled = False
                Else
                    Me.cmdLogIn.Enabled = True
                    Me.tbarMain.Buttons(1).Enabled = True
                End If
        End Select
    End Sub

    Private Sub frm_Lock_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Every result other than Cancel, from the toolbar OK button or cmdLogIn, runs the
        ' password check, and setting e.Cancel keeps the lock screen open.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            ' OK-Click
            ' Pürüfen auf unzulässige Felder (Nothing)
            ' Password eingegeben
            If Me.dtvLock.Items("dtvtxtPassword").Text = "" Then
                SoundHint(SOUNDTYPE.DISABLED)
                ' No, return
                e.Cancel = True
                Exit Sub
            End If
            ' After a failed unlock, LockCount(False) decides the outcome. When it returns True,
            ' closing goes ahead. When it returns False, the error is shown, the field is cleared
            ' and refocused, and closing is cancelled so the user can try again.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Safe Unlock
            If clsSafe.SafeUnLock(Me.dtvLock.Items("dtvtxtPassword").Text) = False Then
                ' Password Falsch
                If LockCount(False) Then
                    ' -> wieder eintragen
                Else
                    ' Rausschmiss
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Me.dtvLock.Items("dtvtxtPassword").Text = ""
                    'set focus on password
                    Me.dtvLock.Items("dtvtxtPassword").SetFocus()

                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' On success the count is reset through LockCount(True), and the idle timer is
                ' reset before the unlock sound plays.
                modMain.LockCount(True)
                clsIdleTimer.Reset()
                SoundHint(SOUNDTYPE.UNLOCK)
            End If
        Else
            ' Cancel closes without any check and only plays the lock sound.
            SoundHint(SOUNDTYPE.LOCK)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdLogIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLogIn.Click
        ' Takes the same path as the toolbar OK button: the result triggers frm_Lock_Closing,
        ' which validates the password.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
