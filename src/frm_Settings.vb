Imports System
Imports System.Data.SqlServerCe
Imports System.IO.Path
Imports System.Security.Cryptography
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF.WindowsCE.Forms
Imports OpenNETCF.Drawing
Imports OpenNETCF.ComponentModel
Imports OpenNETCF.Threading
Imports OpenNETCF.ToolHelp

Imports Resco.Controls
''' <summary>
''' Shows the stored settings from clsSettings in dtvSettings and writes them back when the form
''' closes with any result other than Cancel. When safe mode is on, dtvSettings is hidden and
''' dtvSafeMode is moved over it, so the user must enter the password first. The Closing handler
''' does both jobs. While the prompt is showing, it checks the password and always cancels the
''' close. A right password swaps the views, so the next OK reaches the branch that validates and
''' saves the settings.
''' </summary>
Public Class frm_Settings
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set only by the Friend constructor. It is passed to FillToolBar and ShowHelp. With the
    ''' parameterless constructor it keeps its default value.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        ' MyClass.New runs this class's parameterless constructor, so InitializeComponent has
        ' built the controls before the field is set.
        MyClass.New()
        Me.ToolBarType = ToolBarType
    End Sub

    Private Sub frm_Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        'Textwerte laden
        LoadText()

        'Farben setzen
        LoadColors()

        'Toolbar laden
        FillToolBar(tbarMain, ToolBarType)

        'Einstellungswerte laden
        ' When the data is locked, dtvSettings is hidden so no stored value shows before the
        ' password is entered.
        DirectCast(dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).Checked = clsSettings.SAFEMODE
        If clsSettings.SAFEMODE Then dtvSettings.Visible = False
        ' Both boxes get the stored password, so pressing OK without retyping still passes the
        ' equality check in Closing.
        dtvSettings.Items("dtvtxtPass").Text = clsSettings.PASSWORD
        dtvSettings.Items("dtvtxtPassRep").Text = clsSettings.PASSWORD
        DirectCast(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(("5 " & intLT.getMessage("lblMinutes")))
        DirectCast(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(("15 " & intLT.getMessage("lblMinutes")))
        DirectCast(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(("30 " & intLT.getMessage("lblMinutes")))
        DirectCast(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).Add(("60 " & intLT.getMessage("lblMinutes")))
        ' The items must be added before this line so the index can select one. IDLETIME is stored
        ' as a list index, not in minutes. For example, 2 selects the 30 minutes entry.
        DirectCast(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex = clsSettings.IDLETIME
        DirectCast(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Tiny"))
        DirectCast(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Small"))
        DirectCast(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Normal"))
        DirectCast(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).Add(intLT.getMessage("dtvSettingscbxFontsize_Large"))
        ' FONTSIZE is stored with an offset of two. -2 gives Tiny (index 0), 0 gives Normal (index
        ' 2) and 1 gives Large (index 3). Closing subtracts 2 again.
        DirectCast(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).SelectedIndex = clsSettings.FONTSIZE + 2

        ' The combo box is filled with the card names before the saved name is selected, so the
        ' selection can match one of the entries.
        For Each storage As String In clsHelper.FindStorageCards(True)
            DirectCast(dtvSettings.Items("dtvcbxDefaultStorage"), ItemComboBox).Add(storage)
        Next
        DirectCast(dtvSettings.Items("dtvcbxDefaultStorage"), ItemComboBox).SelectedItem = clsSettings.DEFAULTSTORAGE

        DirectCast(dtvSettings.Items("dtvchkEnableSound"), ItemCheckBox).Checked = clsSettings.SOUND

        If clsSettings.SAFEMODE Then
            ' dtvSafeMode is placed off to the right in the designer. Moving it to x=0 lays it
            ' over dtvSettings.
            dtvSafeMode.Location = New Point(0, 36)
            dtvSafeMode.Visible = True
            dtvSafeMode.Items("dtvtxtPass").SetFocus()
        End If

        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Uses the shared wkBackColor and wkMenuColor values for the form, the panels and both views.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlSettings.BackColor = wkBackColor
        Me.dtvSettings.BackColor = wkBackColor
        Me.dtvSafeMode.BackColor = wkBackColor
    End Sub
    ''' <summary>
    ''' Every caption comes from intLT by key. The item names used here must match the names set in
    ''' the designer, and "dtvtxtPass" exists in both views.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            Me.lblSettingsCaption.Text = .getMessage("lblSettingsCaption")

            Me.dtvSettings.Items("dtvchkSafeMode").Label = .getMessage("dtvSettingschkSafeMode")
            Me.dtvSettings.Items("dtvchkSafeMode").Text = .getMessage("dtvSettingschkSafeMode_Text")
            Me.dtvSettings.Items("dtvtxtPass").Label = .getMessage("dtvSettingstxtPass")
            Me.dtvSettings.Items("dtvtxtPassRep").Label = .getMessage("dtvSettingstxtPassRep")
            Me.dtvSettings.Items("dtvcbxIdleTime").Label = .getMessage("dtvSettingscbxIdleTime")
            Me.dtvSettings.Items("dtvcbxDefaultStorage").Label = .getMessage("dtvSettingscbxDefaultStorage")
            Me.dtvSettings.Items("dtvchkEnableSound").Label = .getMessage("dtvSettingschkEnableSound")
            Me.dtvSettings.Items("dtvchkEnableSound").Text = .getMessage("dtvSettingschkEnableSound_Text")
            Me.dtvSettings.Items("dtvcbxFontsize").Label = .getMessage("dtvSettingscbxFontsize")

            Me.dtvSafeMode.Items("dtvlblSafeMode").Label = .getMessage("dtvSettingslblSafeMode")
            Me.dtvSafeMode.Items("dtvtxtPass").Label = .getMessage("dtvSettingstxtPass")

        End With
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex, not by position. Setting DialogResult closes the
        ' modal form and raises Closing.
        Select Case e.Button.ImageIndex
            Case TBARITEM.CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBARITEM.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' Help pages are passed as message keys, and the image list of frmLogIn is reused
                ' for the dialog.
                ShowHelp(Nothing, _
                         frmLogIn.limgSmall, _
                         ToolBarType, _
                         "lblHelpCaption", _
                         New String() {"Help_Settings1", "Help_Settings2", "Help_Settings3", "Help_Settings4", "Help_Settings5", "Help_Settings6", "Help_Settings7", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, _
                         False, False)

                ' Releases the pushed state of the toolbar button at position 2 once the help call
                ' returns.
                Me.tbarMain.Buttons(2).Pushed = False
        End Select
    End Sub

    ''' <summary>
    ''' Shared by both views. The input panel is shown while an item has focus and hidden when it
    ''' loses focus.
    ''' </summary>
    Private Sub dtvSettings_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSettings.ItemGotFocus, dtvSafeMode.ItemGotFocus
        If Not sipMain.Enabled Then sipMain.Enabled = True
    End Sub
    Private Sub dtvSettings_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSettings.ItemLostFocus, dtvSafeMode.ItemLostFocus
        If sipMain.Enabled Then sipMain.Enabled = False
    End Sub
    ''' <summary>
    ''' Only the visibility of the password rows changes here. Nothing is saved until Closing.
    ''' </summary>
    Private Sub dtvSettings_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvSettings.ItemChanged
        Select Case e.Name
            Case "dtvchkSafeMode"
                Select Case DirectCast(dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).CheckState
                    Case CheckState.Checked
                        dtvSettings.Items("Delimiter01").Visible = True
                        dtvSettings.Items("dtvtxtPass").Visible = True
                        dtvSettings.Items("Delimiter02").Visible = True
                        dtvSettings.Items("dtvtxtPassRep").Visible = True
                        ' Focus goes to the first password box so the new password can be typed at
                        ' once.
                        dtvSettings.Items("dtvtxtPass").SetFocus()
                    Case CheckState.Unchecked
                        dtvSettings.Items("Delimiter01").Visible = False
                        dtvSettings.Items("dtvtxtPass").Visible = False
                        dtvSettings.Items("Delimiter02").Visible = False
                        dtvSettings.Items("dtvtxtPassRep").Visible = False
                End Select
        End Select
    End Sub
    Private Sub frm_Settings_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancel closes at once, with no validation and nothing written to clsSettings.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then Return

        ' Locked state: each path below sets e.Cancel, so the first OK never closes the form.
        If dtvSafeMode.Visible Then
            'Soll Appdata entsperrt werden?
            If dtvSafeMode.Items("dtvtxtPass").Text = clsSettings.PASSWORD Then
                'Passwort in Ordnung-> Ebenen entsperren
                LockCount(True)
                dtvSafeMode.Visible = False
                ' Moves the prompt back off to the right and shows the settings. The following OK
                ' then takes the Else branch.
                dtvSafeMode.Location = New Point(240, 36)
                dtvSettings.Visible = True
                e.Cancel = True
            ElseIf dtvSafeMode.Items("dtvtxtPass").Text = "" Then
                'Kein Passwort eingegeben -> Meldung, abbruch
                MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' An empty entry is reported without calling LockCount.
                dtvSafeMode.Items("dtvtxtPass").SetFocus()
                e.Cancel = True
            Else
                'Falsches Passwort -> Meldung, ebenen um 1 erhöhen
                If Not LockCount(False) Then
                    ' When LockCount(False) returns True, no message is shown and the box is not
                    ' cleared, but the close is still cancelled below.
                    MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    dtvSafeMode.Items("dtvtxtPass").Text = ""
                    dtvSafeMode.Items("dtvtxtPass").SetFocus()
                End If
                e.Cancel = True

            End If
        Else
            'Neue Sicherheitseinst.
            If DirectCast(dtvSettings.Items("dtvchkSafeMode"), ItemCheckBox).Checked Then
                ' With safe mode checked, an empty password blocks the save.
                If dtvSettings.Items("dtvtxtPass").Text <> "" Then
                    ' Both entries must match exactly. For example, "abc" against "abd" clears
                    ' only the repeat box and refocuses it.
                    If dtvSettings.Items("dtvtxtPass").Text = dtvSettings.Items("dtvtxtPassRep").Text Then
                        clsSettings.SAFEMODE = True
                        clsSettings.PASSWORD = dtvSettings.Items("dtvtxtPass").Text
                    Else
                        MessageBox.Show(intLT.getMessage("msgErr_PasswordsNotIdentical"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        dtvSettings.Items("dtvtxtPassRep").Text = ""
                        dtvSettings.Items("dtvtxtPassRep").SetFocus()
                        e.Cancel = True
                        ' Returning here skips the save below, so idle time, storage, sound and
                        ' font size changes are kept in the form but not stored.
                        Return
                    End If
                Else
                    MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    dtvSettings.Items("dtvtxtPass").SetFocus()
                    e.Cancel = True
                    Return
                End If
            Else
                ' Turning safe mode off also clears the stored password.
                clsSettings.SAFEMODE = False
                clsSettings.PASSWORD = ""
            End If
            ' Stored as the list index, the reverse of the Load mapping.
            clsSettings.IDLETIME = DirectCast(dtvSettings.Items("dtvcbxIdleTime"), ItemComboBox).SelectedIndex
            clsSettings.DEFAULTSTORAGE = DirectCast(dtvSettings.Items("dtvcbxDefaultStorage"), ItemComboBox).SelectedItem.ToString
            clsSettings.SOUND = DirectCast(dtvSettings.Items("dtvchkEnableSound"), ItemCheckBox).Checked
            ' For example, Small at index 1 is stored as -1.
            clsSettings.FONTSIZE = DirectCast(dtvSettings.Items("dtvcbxFontsize"), ItemComboBox).SelectedIndex - 2
            ' Persists only after every field has been assigned. Each path that cancels the close
            ' returns before reaching this line.
            clsSettings.SaveSettings()
        End If
    End Sub
End Class
