Imports Microsoft.WindowsCE.Forms

''' <summary>
''' Dialog whose choices are all acted on while it closes, so every outcome runs through the Closing
''' handler, and a check that fails cancels the close so the user can correct the input and confirm
''' again.
''' </summary>
Public Class frm_CardImEx

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
    End Sub

    ''' <summary>
    ''' Chosen by the caller through the Friend constructor and passed to FillToolBar on load; the
    ''' parameterless constructor leaves it at its default value.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Source of the storage card folders listed as locations and of the card files listed for
    ''' import.
    ''' </summary>
    Private clsHelper As New int_pW_Helper

    ''' <summary>
    ''' Chains to New() so InitializeComponent has built the controls before the toolbar type is
    ''' stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub

    Private Sub frm_CardImEx_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The lock handlers are attached only when clsSafe exists, so without it the panel is
        ' never hidden.
        If Not clsSafe Is Nothing Then
            AddHandler Locked, AddressOf LockScreen
            AddHandler UnLocked, AddressOf UnlockScreen
        End If

        ' LoadText must run before the action selection below, because it adds the two action
        ' entries, Import at index 0 and Export at index 1.
        LoadText()
        LoadColors()

        FillToolBar(tbarMain, ToolBarType)
        ' The default export name is an eight digit year, month and day stamp followed by
        ' "-Cards".
        dtvCardImEx.Items("dtvtxtFileName").Text = Format(Date.Now, "yyyyMMdd") & "-Cards"

        Dim LocationName As String
        ' The program folder is always entry 0. Later code tests for index 0 and uses strAppPath
        ' instead of the entry's text, because the text is a translated label and not a path.
        DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(intLT.getMessage("lblProgramDir"))

        ' Each storage card entry's text is used directly as the folder path when files are listed
        ' and when the target path is built.
        For Each LocationName In clsHelper.FindStorageCards(True)
            DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(LocationName)
        Next LocationName

        DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        DirectCast(dtvCardImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Hides the whole panel while locked, so no field stays on screen; any exception raised while
    ''' hiding is swallowed.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlCardImEx.Visible = False
        Catch
        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlCardImEx.Visible = True
        Catch
        End Try
    End Sub

    Private Sub LoadColors()
        Me.BackColor = modMain.wkBackColor

        pnlCaption.BackColor = modMain.wkMenuColor

        pnlCardImEx.BackColor = modMain.wkBackColor
        dtvCardImEx.BackColor = modMain.wkBackColor
    End Sub

    Private Sub LoadText()
        With intLT
            lblCardImExCaption.Text = .getMessage("lblCardImExCaption")
            With DirectCast(dtvCardImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox)
                .Label = intLT.getMessage("dtvCardImExcbxAction")
                .Add(intLT.getMessage("dtvCardImExcbxAction_Import"))
                .Add(intLT.getMessage("dtvCardImExcbxAction_Export"))
            End With
            dtvCardImEx.Items("dtvcbxLocation").Label = intLT.getMessage("dtvCardImExcbxLocation")
            dtvCardImEx.Items("dtvcbxFile").Label = intLT.getMessage("dtvCardImExcbxFile")
            dtvCardImEx.Items("dtvtxtFileName").Label = intLT.getMessage("dtvCardImExtxtFileName")
        End With
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by image index. Setting DialogResult closes the dialog and raises
        ' Closing, where the real work happens.
        Select Case e.Button.ImageIndex
            Case TBARITEM.CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBARITEM.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case TBARITEM.HELP
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                If Not clsSafe Is Nothing Then
                    ' The help list includes the lock button entry and uses the CANCELOKHELPLOCK
                    ' toolbar only when clsSafe reports SAFE; otherwise the lock entry is left out.
                    If clsSafe.SAFE Then
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() {"Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                    Else
                        ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                    End If
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() {"Help_CardImEx1", "Help_CardImEx2", "Help_CardImEx3", "Help_CardImEx4", "Help_CardImEx5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If

                ' After ShowHelp returns, this clears the pushed state of the button at position 2
                ' in the toolbar's button collection. That position is separate from the image
                ' index tested above.
                tbarMain.Buttons(2).Pushed = False
            Case TBARITEM.LOCK
                Lock()
        End Select
    End Sub

    Private Sub dtvCardImEx_ItemGotFocus(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCardImEx.ItemGotFocus
        ' The input panel is enabled whenever a detail item takes focus and disabled again when it
        ' loses focus.
        If Not sipMain.Enabled Then sipMain.Enabled = True
    End Sub

    Private Sub dtvCardImEx_ItemLostFocus(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCardImEx.ItemLostFocus
        If sipMain.Enabled Then sipMain.Enabled = False
    End Sub

    Private Sub dtvCardImEx_ItemChanged(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCardImEx.ItemChanged
        Select Case e.Name
            Case "dtvtxtFileName"
                ' Backslashes are stripped, so the typed name cannot add a subfolder to the path
                ' built on close; for example "a\b" becomes "ab".
                e.item.Text = e.item.Text.Replace("\", "")
            Case "dtvcbxAction"
                Select Case DirectCast(dtvCardImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
                    ' Import hides the name field and shows the file list, starting from the
                    ' program folder.
                    Case 0
                        dtvCardImEx.Items("dtvtxtFileName").Visible = False
                        DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
                        dtvCardImEx.Items("dtvcbxFile").Visible = True
                    ' Export shows the name field instead and moves the location to entry 1, the
                    ' first storage card found.
                    Case 1
                        dtvCardImEx.Items("dtvcbxFile").Visible = False
                        DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 1
                        dtvCardImEx.Items("dtvtxtFileName").Visible = True
                        dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                End Select
            Case "dtvcbxLocation"
                ' Index 0 stands for the program folder, so it maps to strAppPath; any other
                ' entry's text is already a folder path.
                If DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then
                    FillFileBox(strAppPath)
                Else
                    FillFileBox(dtvCardImEx.Items("dtvcbxLocation").Text)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the file list for one folder, listing each card file without its extension.
    ''' </summary>
    Private Sub FillFileBox(ByVal Path As String)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        DirectCast(dtvCardImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Clear()
        Dim strFile As String
        For Each strFile In clsHelper.FindFilesInFolder(Path, strExtensionCardFile)
            ' The extension is removed here because the Closing handler adds "." and the extension
            ' back; for example "Backup." plus the extension is listed as "Backup". Replace
            ' removes every occurrence, not just the last one.
            DirectCast(dtvCardImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(strFile.Replace("." & strExtensionCardFile, ""))
        Next strFile

        ' When the folder has no card files, the list is disabled instead of being given a
        ' selection.
        If DirectCast(dtvCardImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Items.Length > 0 Then
            dtvCardImEx.Items("dtvcbxFile").Enabled = True
            DirectCast(dtvCardImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        Else
            dtvCardImEx.Items("dtvcbxFile").Enabled = False
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub frm_CardImEx_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While the screen is locked, every close is refused with a sound, whatever the
        ' DialogResult.
        If Not clsSafe Is Nothing Then
            If clsSafe.LOCKED Then
                SoundHint(SOUNDTYPE.DISABLED)
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' Any result other than Cancel runs the chosen action. A failure sets e.Cancel, so the
        ' dialog only closes after a successful import or export.
        If Not Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Dim strFilePath As String

            ' The folder is chosen the same way as in the location change handler, with index 0
            ' mapped to strAppPath.
            If DirectCast(dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then
                strFilePath = strAppPath
            Else
                strFilePath = dtvCardImEx.Items("dtvcbxLocation").Text
            End If

            Select Case DirectCast(dtvCardImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex
                Case 0      'IMPORT
                    ' An empty file text means nothing was chosen, for example when the folder had
                    ' no card files.
                    If dtvCardImEx.Items("dtvcbxFile").Text = "" Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' The full path is the folder, a backslash, the listed name and "." plus the
                    ' extension, which reverses the stripping done in FillFileBox.
                    strFilePath &= "\" & dtvCardImEx.Items("dtvcbxFile").Text & "." & strExtensionCardFile
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' CardImport reports failure by returning False; the wait cursor is reset
                    ' before the error box so it does not stay over the message.
                    If Not clsSettings.CardImport(strFilePath) Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Exit Sub
                    End If
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Case 1      'EXPORT
                    ' Export is refused when CardsGetList returns fewer than two rows; a list with
                    ' one row therefore gives the "no card" notice.
                    If clsSettings.CardsGetList().Rows.Count < 2 Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoCardToExport"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' The name is checked after the card count, so an empty store is reported even
                    ' when the name is blank.
                    If dtvCardImEx.Items("dtvtxtFileName").Text = "" Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoFileName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                        e.Cancel = True
                        Exit Sub
                    End If
                    strFilePath &= "\" & dtvCardImEx.Items("dtvtxtFileName").Text & "." & strExtensionCardFile

                    ' Yes is the default button, so confirming the prompt overwrites the existing
                    ' file; No keeps the dialog open with focus on the name.
                    If System.IO.File.Exists(strFilePath) Then
                        If MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                            e.Cancel = True
                            dtvCardImEx.Items("dtvtxtFileName").SetFocus()
                            Exit Sub
                        End If
                    End If

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' CardExport failure is handled like import failure: the cursor is reset, an
                    ' error is shown and the close is cancelled for another try.
                    If Not clsSettings.CardExport(strFilePath) Then
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        e.Cancel = True
                        Exit Sub
                    End If
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            End Select
        End If
    End Sub
End Class
