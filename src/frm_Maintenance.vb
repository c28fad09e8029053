''' <summary>
''' Maintenance from the login screen: compacts a registered safe, backs up the settings database
''' (with the card icons beside it) to a storage location or restores it from a backup there. The
''' chosen action runs in Closing; a failed check cancels the close so the input can be corrected.
''' </summary>
Public Class frm_Maintenance

#Region " Declares "

    ''' <summary>
    ''' Toolbar layout handed in through the Friend constructor, passed to FillToolBar in Load and
    ''' to ShowHelp.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Helper that lists the storage locations and the backup files in one of them.
    ''' </summary>
    Private clsHelper As New int_pW_Helper
    ''' <summary>
    ''' ID and encryption of each safe, in the order of the safe list.
    ''' </summary>
    Private iaSafeIDs() As Integer
    Private baSafeEncrypted() As Boolean

    ''' <summary>
    ''' Entries of the action list.
    ''' </summary>
    Private Enum ACTIONTYPE
        CLEAN = 0
        BACKUP
        RESTORE
    End Enum

#End Region

#Region " Constructor Overloads "

    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub

#End Region

#Region " Form Events "

    Private Sub frm_Maintenance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dtSafes As DataTable
        Dim strLocation As String
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor

        ' clsSafe exists only while a safe is open; before the login there is nothing to hide.
        If Not clsSafe Is Nothing Then
            AddHandler Locked, AddressOf LockScreen
            AddHandler UnLocked, AddressOf UnlockScreen
        End If

        ' LoadText adds the three actions, so it runs before an action is selected below.
        LoadText()
        LoadColors()
        FillToolBar(Me.tbarMain, Me.ToolBarType)

        ' Registered safes by name; the active one is preselected.
        dtSafes = clsSettings.SafeGetList
        ReDim iaSafeIDs(dtSafes.Rows.Count - 1)
        ReDim baSafeEncrypted(dtSafes.Rows.Count - 1)
        For i = 0 To dtSafes.Rows.Count - 1
            iaSafeIDs(i) = CInt(dtSafes.Rows(i)("ID"))
            baSafeEncrypted(i) = CBool(dtSafes.Rows(i)("Encrypted"))
            CType(dtvMaintenance.Items("dtvcbxSafe"), Resco.Controls.ItemComboBox).Add(dtSafes.Rows(i)("Name").ToString)
        Next
        If dtSafes.Rows.Count > 0 Then
            CType(dtvMaintenance.Items("dtvcbxSafe"), Resco.Controls.ItemComboBox).SelectedIndex = 0
            For i = 0 To dtSafes.Rows.Count - 1
                If CInt(dtSafes.Rows(i)("Active")) <> 0 Then
                    CType(dtvMaintenance.Items("dtvcbxSafe"), Resco.Controls.ItemComboBox).SelectedIndex = i
                End If
            Next
        Else
            dtvMaintenance.Items("dtvcbxSafe").Enabled = False
        End If

        ' A backup is named after the day it is made, e.g. "20240131-Settings".
        dtvMaintenance.Items("dtvtxtFileName").Text = Format(Date.Now, "yyyyMMdd") & "-Settings"

        For Each strLocation In clsHelper.FindStorageCards(True)
            CType(dtvMaintenance.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(strLocation)
        Next
        CType(dtvMaintenance.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedItem = clsSettings.DEFAULTSTORAGE
        If CType(dtvMaintenance.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = -1 Then
            CType(dtvMaintenance.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        End If

        CType(dtvMaintenance.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = ACTIONTYPE.CLEAN
        ShowActionItems()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hides the panel while the program is locked; an exception while hiding is ignored.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.pnlMaintenance.Visible = False
        Catch exVisible As Exception
        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            Me.pnlMaintenance.Visible = True
        Catch exVisible As Exception
        End Try
    End Sub

#End Region

#Region " Procedures "

    Private Sub LoadColors()
        Me.BackColor = wkBackColor

        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlMaintenance.BackColor = wkBackColor
        Me.dtvMaintenance.BackColor = wkBackColor
    End Sub

    Private Sub LoadText()
        With intLT
            Me.lblMaintenanceCaption.Text = .getMessage("mitDatabaseMaintenance")

            With CType(Me.dtvMaintenance.Items("dtvcbxAction"), Resco.Controls.ItemComboBox)
                .Label = intLT.getMessage("dtvCardImExcbxAction")
                .Add(intLT.getMessage("dtvMaintenancecbxAction_Clean"))
                .Add(intLT.getMessage("dtvMaintenancecbxAction_BackUp"))
                .Add(intLT.getMessage("dtvMaintenancecbxAction_Restore"))
            End With
            Me.dtvMaintenance.Items("dtvcbxSafe").Label = .getMessage("dtvMaintenancecbxSafe")
            Me.dtvMaintenance.Items("dtvtxtPassword").Label = .getMessage("dtvLogIntxtPassword")
            Me.dtvMaintenance.Items("dtvcbxLocation").Label = .getMessage("dtvDBAddcbxLocation")
            Me.dtvMaintenance.Items("dtvcbxFile").Label = .getMessage("dtvCardImExcbxFile")
            Me.dtvMaintenance.Items("dtvtxtFileName").Label = .getMessage("dtvCardImExtxtFileName")
        End With
    End Sub

    ''' <summary>
    ''' Shows the items the chosen action needs: the safe (and its password when it is encrypted)
    ''' for compacting, the location with a new file name for a backup, the location with the
    ''' backups found there for a restore.
    ''' </summary>
    Private Sub ShowActionItems()
        Dim iAction As Integer = CType(dtvMaintenance.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
        Dim iSafe As Integer = CType(dtvMaintenance.Items("dtvcbxSafe"), Resco.Controls.ItemComboBox).SelectedIndex

        dtvMaintenance.Items("dtvcbxSafe").Visible = (iAction = ACTIONTYPE.CLEAN)
        dtvMaintenance.Items("Delimiter02").Visible = (iAction = ACTIONTYPE.CLEAN)
        dtvMaintenance.Items("dtvtxtPassword").Visible = (iAction = ACTIONTYPE.CLEAN) AndAlso iSafe >= 0 AndAlso baSafeEncrypted(iSafe)

        dtvMaintenance.Items("dtvcbxLocation").Visible = (iAction <> ACTIONTYPE.CLEAN)
        dtvMaintenance.Items("Delimiter03").Visible = (iAction <> ACTIONTYPE.CLEAN)
        dtvMaintenance.Items("dtvtxtFileName").Visible = (iAction = ACTIONTYPE.BACKUP)
        dtvMaintenance.Items("dtvcbxFile").Visible = (iAction = ACTIONTYPE.RESTORE)
    End Sub

    ''' <summary>
    ''' A backup is a copy of the settings database and keeps its extension, e.g. "sdf".
    ''' </summary>
    Private Function BackUpExtension() As String
        Return System.IO.Path.GetExtension(strConfigPath).TrimStart("."c)
    End Function

    ''' <summary>
    ''' Lists the backups in a folder without their extension; the settings database itself is
    ''' left out.
    ''' </summary>
    Private Sub FillFileBox(ByVal Path As String)
        Dim strFile As String

        Cursor.Current = Cursors.WaitCursor

        CType(dtvMaintenance.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Clear()
        For Each strFile In clsHelper.FindFilesInFolder(Path, BackUpExtension)
            If String.Compare(Path & "\" & strFile, strConfigPath, True) <> 0 Then
                CType(dtvMaintenance.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(System.IO.Path.GetFileNameWithoutExtension(strFile))
            End If
        Next

        If CType(dtvMaintenance.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Items.Length > 0 Then
            dtvMaintenance.Items("dtvcbxFile").Enabled = True
            CType(dtvMaintenance.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        Else
            dtvMaintenance.Items("dtvcbxFile").Enabled = False
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by their image index. Setting DialogResult leads into Closing,
        ' where the work is done.
        Select Case e.Button.ImageIndex
            Case TBARITEM.CANCEL
                Me.DialogResult = DialogResult.Cancel
            Case TBARITEM.OK
                Me.DialogResult = DialogResult.OK
            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)

                ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", New String() {"Help_Maintenance1", "Help_Maintenance2", "Help_Maintenance3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)

                ' Releases the help button itself once help returns.
                e.Button.Pushed = False
            Case TBARITEM.LOCK
                Lock()
        End Select
    End Sub

#End Region

#Region " Focus Procedures "

    Private Sub dtvMaintenance_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvMaintenance.ItemGotFocus
        ' The input panel is enabled only while a detail item has focus.
        If Not Me.sipMain.Enabled Then Me.sipMain.Enabled = True
    End Sub

    Private Sub dtvMaintenance_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvMaintenance.ItemLostFocus
        If Me.sipMain.Enabled Then Me.sipMain.Enabled = False
    End Sub

#End Region

#Region " Value Changed "

    Private Sub dtvMaintenance_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvMaintenance.ItemChanged
        Select Case e.Name
            Case "dtvcbxAction", "dtvcbxSafe"
                ' The lists are filled in Load before an action is chosen, so the safe arrays
                ' exist by then.
                If Not iaSafeIDs Is Nothing Then ShowActionItems()
            Case "dtvcbxLocation"
                FillFileBox(dtvMaintenance.Items("dtvcbxLocation").Text)
            Case "dtvtxtFileName"
                ' Backslashes are stripped, so the name cannot add a subfolder to the path; for
                ' example "a\b" becomes "ab".
                If e.item.Text.IndexOf("\") >= 0 Then e.item.Text = e.item.Text.Replace("\", "")
        End Select
    End Sub

#End Region

#Region " Closing "

    Private Sub frm_Maintenance_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim iSafe As Integer
        Dim boolWrongPass As Boolean = False
        Dim boolDone As Boolean
        Dim strFilePath As String

        ' While the program is locked the dialog cannot close at all.
        If Not clsSafe Is Nothing Then
            If clsSafe.LOCKED Then
                SoundHint(SOUNDTYPE.DISABLED)
                e.Cancel = True
                Exit Sub
            End If
        End If

        If Me.DialogResult = DialogResult.Cancel Then Exit Sub

        Select Case CType(dtvMaintenance.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
            Case ACTIONTYPE.CLEAN
                iSafe = CType(dtvMaintenance.Items("dtvcbxSafe"), Resco.Controls.ItemComboBox).SelectedIndex
                If iSafe < 0 Then
                    MessageBox.Show(intLT.getMessage("msgInf_NoDatabaseSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    Exit Sub
                End If
                If baSafeEncrypted(iSafe) And dtvMaintenance.Items("dtvtxtPassword").Text = "" Then
                    MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    dtvMaintenance.Items("dtvtxtPassword").SetFocus()
                    e.Cancel = True
                    Exit Sub
                End If

                Cursor.Current = Cursors.WaitCursor
                Try
                    ' The password is passed only for an encrypted safe.
                    boolDone = clsSettings.SafeClean(iaSafeIDs(iSafe), dtvMaintenance.Items("dtvtxtPassword").Text, boolWrongPass)
                Catch ex As Exception
                    LogError(ex, Me.ToString & ".Closing")
                    boolDone = False
                End Try
                Cursor.Current = Cursors.Default

                If boolWrongPass Then
                    ' A wrong password counts like one at the login; when LockCount(False)
                    ' returns True the program ends.
                    If Not LockCount(False) Then
                        MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        dtvMaintenance.Items("dtvtxtPassword").Text = ""
                        dtvMaintenance.Items("dtvtxtPassword").SetFocus()
                    End If
                    e.Cancel = True
                    Exit Sub
                End If
                If Not boolDone Then
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    Exit Sub
                End If
                If baSafeEncrypted(iSafe) Then LockCount(True)

            Case ACTIONTYPE.BACKUP
                If dtvMaintenance.Items("dtvtxtFileName").Text.Trim = "" Then
                    MessageBox.Show(intLT.getMessage("msgInf_NoFileName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    dtvMaintenance.Items("dtvtxtFileName").SetFocus()
                    e.Cancel = True
                    Exit Sub
                End If
                strFilePath = dtvMaintenance.Items("dtvcbxLocation").Text & "\" & dtvMaintenance.Items("dtvtxtFileName").Text.Trim & "." & BackUpExtension()

                ' SettingsBackUp does not overwrite, so a confirmed overwrite removes the old
                ' backup and its icon archive first.
                If System.IO.File.Exists(strFilePath) Then
                    If MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                        dtvMaintenance.Items("dtvtxtFileName").SetFocus()
                        e.Cancel = True
                        Exit Sub
                    End If
                    Try
                        System.IO.File.Delete(strFilePath)
                        If System.IO.File.Exists(strFilePath & strExtensionZIP) Then System.IO.File.Delete(strFilePath & strExtensionZIP)
                    Catch ex As Exception
                        LogError(ex, Me.ToString & ".Closing")
                    End Try
                End If

                Cursor.Current = Cursors.WaitCursor
                If Not clsSettings.SettingsBackUp(strFilePath) Then
                    Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    Exit Sub
                End If
                Cursor.Current = Cursors.Default

            Case ACTIONTYPE.RESTORE
                If dtvMaintenance.Items("dtvcbxFile").Text = "" Then
                    MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    Exit Sub
                End If
                strFilePath = dtvMaintenance.Items("dtvcbxLocation").Text & "\" & dtvMaintenance.Items("dtvcbxFile").Text & "." & BackUpExtension()

                Cursor.Current = Cursors.WaitCursor
                If Not clsSettings.SettingsRestore(strFilePath) Then
                    Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True
                    Exit Sub
                End If
                ' The restored values replace the ones read at the start.
                clsSettings.LoadSettings()
                Cursor.Current = Cursors.Default
        End Select
    End Sub

#End Region

End Class
