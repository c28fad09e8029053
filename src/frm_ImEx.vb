Imports pocketWorks.dev

Public Class frm_ImEx
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Toolbar layout passed to FillToolBar on load. Only the Friend constructor sets it; the
    ''' parameterless constructor leaves the enum's default value.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Helper that lists the storage cards for the location combo and the matching files for the
    ''' file combo.
    ''' </summary>
    Private clsHelper As New int_pW_Helper
#End Region

#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
    ''' <summary>
    ''' Lets the caller choose the toolbar layout before the form loads. Me.New() runs first, so the
    ''' designer controls exist before the field is assigned.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub
#End Region

#Region "FormLoad/Locked/UnLocked"
    ''' <summary>
    ''' Wires the lock events and loads texts, colours and toolbar, then fills the storage cards.
    ''' Selecting an action starts the chain of ItemChanged cascades that fills the remaining
    ''' combos.
    ''' </summary>
    Private Sub frm_ImEx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Cursor.Current = Cursors.WaitCursor
        'Bind Events
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen
        LoadText()
        LoadColors()
        FillToolBar(tbarMain, ToolBarType)
        ' Proposes an export file name made of the current date as yyyyMMdd, a dash and the active
        ' safe's name with spaces turned into underscores. For example, a safe called "Home Safe"
        ' gives yyyyMMdd-Home_Safe.
        dtvImEx.Items("dtvtxtFileName").Text = Format(Date.Now(), "yyyyMMdd") & "-" & clsSettings.SafeGetActive(Nothing, False, 0).Replace(" ", "_")

        Dim sCard As String
        For Each sCard In clsHelper.FindStorageCards(True)
            CType(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(sCard)
        Next sCard

        ' Index 1 is Export, which makes export the initial action. This assignment drives
        ' ItemChanged for dtvcbxAction, which fills the type combo, then the location, then the
        ' file list.
        CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 1
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub LockScreen()
        ' Any error while hiding the panel is caught and ignored, so the lock handler never
        ' throws.
        Try
            pnlImEx.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UnlockScreen()
        ' Mirror of LockScreen: the inputs become visible again, and errors are ignored the same
        ' way.
        Try
            pnlImEx.Visible = True
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "LoadColors/LoadText"
    Private Sub LoadColors()
        ' The wk* colour globals are applied so this form matches the rest of the app's theme.
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlImEx.BackColor = wkBackColor
        Me.dtvImEx.BackColor = wkBackColor
    End Sub
    Private Sub LoadText()
        With intLT
            Me.lblImExCaption.Text = .getMessage("lblImExCaption")

            dtvImEx.Items("dtvcbxAction").Label = .getMessage("dtvImExcbxAction")
            ' Items are added in this order, so Import is index 0 and Export is index 1.
            ' ItemChanged and the Closing handler both rely on these index values.
            CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvImExcbxAction_Import"))
            CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvImExcbxAction_Export"))

            dtvImEx.Items("dtvcbxLocation").Label = .getMessage("dtvImExcbxLocation")
            dtvImEx.Items("dtvcbxFile").Label = .getMessage("dtvImExcbxFile")
            dtvImEx.Items("dtvtxtFileName").Label = .getMessage("dtvImExtxtFileName")
            dtvImEx.Items("dtvtxtPassword").Label = .getMessage("dtvImExtxtPassword")
        End With
    End Sub
#End Region

#Region "ToolBar & Menus"
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by their image index, which FillToolBar sets to the TBARITEM
        ' values.
        Select Case e.Button.ImageIndex()
            Case TBARITEM.CANCEL
                ' Setting DialogResult closes the modal form. The Closing handler then decides
                ' whether the close is allowed.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBARITEM.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' When clsSafe.SAFE is set, the help uses the SAFE toolbar and adds the lock
                ' button's help text. Otherwise the same list is shown without it.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_ImEx1", "Help_ImEx2", "Help_ImEx3", "Help_ImEx4", "Help_ImEx5", "Help_ImEx6", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_ImEx1", "Help_ImEx2", "Help_ImEx3", "Help_ImEx4", "Help_ImEx5", "Help_ImEx6", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If
                ' Releases the pushed state of the toolbar button at index 2 once ShowHelp
                ' returns.
                Me.tbarMain.Buttons(2).Pushed = False
            Case TBARITEM.LOCK
                Lock()
        End Select
    End Sub
#End Region

#Region "dtvImEx_Events"
    Private Sub dtvImEx_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvImEx.ItemGotFocus
        ' The soft input panel is only enabled while a DetailView item has focus, so the keyboard
        ' is available for typing the file name or password.
        If Not sipMain.Enabled Then sipMain.Enabled = True
    End Sub
    Private Sub dtvImEx_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvImEx.ItemLostFocus
        If sipMain.Enabled Then sipMain.Enabled = False
    End Sub
    Private Sub dtvImEx_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvImEx.ItemChanged
        Select Case e.Name
            Case "dtvtxtFileName"
                ' Backslashes are stripped because the Closing handler builds the path as location
                ' & "\" & name. A backslash in the name would point the export into a subfolder.
                e.item.Text = e.item.Text.Replace("\", "")
            Case "dtvcbxAction"
                ' Switching action empties the type list and hides the password. The type
                ' selection at the end of this case decides whether the password is shown again.
                CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Clear()

                dtvImEx.Items("dtvtxtPassword").Visible = False

                Select Case CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex

                    Case 0  'import
                        'Change label
                        dtvImEx.Items("dtvcbxType").Label = intLT.getMessage("dtvImExcbxType_Source")
                        'fill combo with import types
                        Dim sType As String
                        ' saImportTypes is indexed in step with iaImportNP, saImportExt and the
                        ' import type passed to DataImport. The selected index of dtvcbxType is
                        ' used for all four.
                        For Each sType In saImportTypes
                            CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(sType)
                        Next sType
                        'change visibility of controls
                        dtvImEx.Items("dtvtxtFileName").Visible = False
                        dtvImEx.Items("dtvcbxFile").Visible = True
                    Case 1  'export
                        'Change label
                        dtvImEx.Items("dtvcbxType").Label = intLT.getMessage("dtvImExcbxType_Dest")
                        'fill combo with export types
                        Dim sType As String
                        ' saExportType is indexed in step with saExportExt and the export type
                        ' passed to DataExport.
                        For Each sType In saExportType
                            CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(sType)
                        Next sType
                        'change visibility of controls
                        dtvImEx.Items("dtvcbxFile").Visible = False
                        dtvImEx.Items("dtvtxtFileName").Visible = True
                        ' For export, focus moves straight to the file name box, which already
                        ' holds the proposed name from load.
                        dtvImEx.Items("dtvtxtFileName").SetFocus()
                End Select
                ' Resetting to -1 first makes the assignment of 0 a real change, so the dtvcbxType
                ' branch runs even when index 0 was already selected.
                CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = -1
                CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = 0

            Case "dtvcbxType"
                If CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex <> -1 Then

                    'if import
                    If CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then
                        ' For import, iaImportNP flags each source type: 0 means no password is
                        ' needed, 1 shows and focuses the password box. Export never shows it.
                        Select Case iaImportNP(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex)
                            Case 0  'no password needed
                                dtvImEx.Items("dtvtxtPassword").Visible = False
                            Case 1  'password needed
                                dtvImEx.Items("dtvtxtPassword").Visible = True
                                dtvImEx.Items("dtvtxtPassword").SetFocus()
                        End Select
                    Else 'noimport/export
                        dtvImEx.Items("dtvtxtPassword").Visible = False
                    End If
                End If

                ' The same -1 then 0 reset forces the dtvcbxLocation branch to rerun, so the file
                ' list follows the new type's extension.
                CType(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = -1
                CType(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
            Case "dtvcbxLocation"
                If CType(dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex <> -1 AndAlso CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex <> -1 Then
                    If CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then
                        FillFileBox(dtvImEx.Items("dtvcbxLocation").Text, saImportExt(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex))
                    Else
                        FillFileBox(dtvImEx.Items("dtvcbxLocation").Text, saExportExt(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex))
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Lists the files in Path that carry Extension. The combo is enabled with its first file
    ''' selected, or disabled when nothing matches.
    ''' </summary>
    Private Sub FillFileBox(ByVal Path As String, ByVal Extension As String)
        Cursor.Current = Cursors.WaitCursor
        CType(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Clear()

        Dim sFile As String
        For Each sFile In clsHelper.FindFilesInFolder(Path, Extension)
            CType(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(sFile)
        Next sFile
        If CType(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Items.Length > 0 Then
            dtvImEx.Items("dtvcbxFile").Enabled = True
            CType(dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        Else : dtvImEx.Items("dtvcbxFile").Enabled = False
        End If
        Cursor.Current = Cursors.Default

    End Sub
#End Region

#Region "Formclosing Event"
    ''' <summary>
    ''' Import and export happen here, when the form closes. Each failed check sets e.Cancel, so the
    ''' form stays open with the user's input kept. While locked, closing is refused with a sound.
    ''' </summary>
    Private Sub frm_ImEx_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            ' Any result other than Cancel goes on to import or export, and that includes a close
            ' that never set DialogResult.
            If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
                ' The selected storage card is the base folder for both import and export paths.
                Dim sFilePath As String = dtvImEx.Items("dtvcbxLocation").Text
                Select Case CType(dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0 'import
                        ' Import is refused for an unregistered licence. Export has no such check.
                        If Not License.REGISTERED Then
                            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered2"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            Exit Sub
                        End If
                        If dtvImEx.Items("dtvcbxFile").Text = "" Then
                            MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            Exit Sub
                        End If

                        ' Location L and file F give the path L\F.
                        sFilePath = sFilePath & "\" & dtvImEx.Items("dtvcbxFile").Text()
                        ' The password checks only apply to source types flagged nonzero in
                        ' iaImportNP.
                        If iaImportNP(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex) <> 0 Then 'check for pw
                            If dtvImEx.Items("dtvtxtPassword").Visible = True And dtvImEx.Items("dtvtxtPassword").Text = "" Then
                                MessageBox.Show(intLT.getMessage("msgInf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                dtvImEx.Items("dtvtxtPassword").SetFocus()
                                e.Cancel = True
                                Exit Sub
                            Else
                                Cursor.Current = Cursors.WaitCursor
                                ' The password is verified against the file before any data is
                                ' imported. On failure the box is cleared and refocused for
                                ' another try.
                                If Not clsSafe.DataCheckPassword(cls_SafeDB.IMPORTTYPE.MYCODESLITE, sFilePath, dtvImEx.Items("dtvtxtPassword").Text) Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    dtvImEx.Items("dtvtxtPassword").Text = ""
                                    dtvImEx.Items("dtvtxtPassword").SetFocus()
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            End If
                        End If

                        Cursor.Current = Cursors.WaitCursor
                        ' The type index, the path and the password text are handed to DataImport.
                        ' For a type that needs no password, the text is whatever the hidden box
                        ' holds.
                        If Not clsSafe.DataImport(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex, sFilePath, dtvImEx.Items("dtvtxtPassword").Text) Then
                            Cursor.Current = Cursors.Default
                            dtvImEx.Items("dtvtxtPassword").Text = ""
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            Exit Sub
                        Else
                            Cursor.Current = Cursors.Default
                        End If

                    Case 1 'export
                        If dtvImEx.Items("dtvtxtFileName").Text = "" Then
                            MessageBox.Show(intLT.getMessage("msgInf_NoFileName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            dtvImEx.Items("dtvtxtFileName").SetFocus()
                            e.Cancel = True
                            Exit Sub
                        Else
                            ' Location L, name N and type extension E give L\N.E. The extension is
                            ' always appended, so the user types only the base name.
                            sFilePath = sFilePath & "\" & dtvImEx.Items("dtvtxtFileName").Text() & "." & saExportExt(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex)
                            ' An existing file is only replaced after the user answers Yes. No
                            ' keeps the form open with focus on the name.
                            If IO.File.Exists(sFilePath) Then
                                ' Check whether to overwrite.
                                If MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                                    e.Cancel = True
                                    dtvImEx.Items("dtvtxtFileName").SetFocus()
                                    Exit Sub
                                End If
                            End If
                            Cursor.Current = Cursors.WaitCursor
                            ' On failure the form stays open so the user can retry with other
                            ' settings. On success the close goes ahead.
                            If Not clsSafe.DataExport(CType(dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex, sFilePath) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                Exit Sub
                            Else
                                Cursor.Current = Cursors.Default
                            End If
                        End If
                End Select
            End If
        End If
    End Sub
#End Region

End Class
