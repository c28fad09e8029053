Option Strict On
Option Explicit On 

Partial Public Class frm_DBAdd

    ''' <summary>
    ''' Toolbar layout handed in through the Friend constructor; Load passes it to FillToolBar and
    ''' the help button passes it to ShowHelp, and with the parameterless constructor it keeps its
    ''' default value.
    ''' </summary>
    Private ToolBarType As modMain.TBARTYPE
    ''' <summary>
    ''' Helper that lists storage cards in Load and files by extension in FillFileBox.
    ''' </summary>
    Private clsHelper As New int_pW_Helper

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Friend Sub New(ByVal ToolBarType As modMain.TBARTYPE)
        ' Me.New runs InitializeComponent first, so the controls exist before Load reads the
        ' stored toolbar type.
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub

    Private Sub frm_DBAdd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sCard As String

        Cursor.Current = Cursors.WaitCursor

        Call LoadText()
        Call LoadColors()

        Call FillToolBar(tbarMain, ToolBarType)

        ' Each storage card entry later becomes the start of a path, because strFolderData is
        ' appended to the selected location text in both FillFileBox and Closing.
        For Each sCard In clsHelper.FindStorageCards(True)
            CType(dtvDBAdd.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).Add(sCard)
        Next

        ' FillFileBox is reached only through ItemChanged of this location item, so the file list
        ' depends on this selection.
        CType(dtvDBAdd.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedItem = clsSettings.DEFAULTSTORAGE

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor

        Me.pnlDBAdd.BackColor = wkBackColor
        Me.dtvDBAdd.BackColor = wkBackColor
    End Sub

    Private Sub LoadText()
        With intLT
            lblDBAddCaption.Text = .getMessage("lblDBAddCaption")

            dtvDBAdd.Items("dtvcbxLocation").Label = .getMessage("dtvDBAddcbxLocation")
            dtvDBAdd.Items("dtvcbxFile").Label = .getMessage("dtvDBAddcbxFile")
        End With
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Dim HelpTexts(4) As String
        HelpTexts(0) = "Help_DBAdd1"
        HelpTexts(1) = "Help_DBAdd2"
        HelpTexts(2) = "Help_cmdCancel"
        HelpTexts(3) = "Help_cmdOK"
        HelpTexts(4) = "Help_cmdHelp"

        ' Buttons are told apart by ImageIndex, not by position; setting DialogResult ends the
        ' modal dialog and leads into frm_DBAdd_Closing, where the real work happens.
        Select Case e.Button.ImageIndex
            Case TBARITEM.CANCEL
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBARITEM.OK
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                Call SoundHint(SOUNDTYPE.MENUOPEN)

                Call ShowHelp(Nothing, frmLogIn.limgSmall, ToolBarType, "lblHelpCaption", HelpTexts, False, False)

                ' Releases the button at position 2 after help returns; this is a position in
                ' Buttons, unlike the ImageIndex used above.
                Me.tbarMain.Buttons(2).Pushed = False
        End Select
    End Sub

    Private Sub dtvDBAdd_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvDBAdd.ItemChanged
        Select Case e.Name
            Case "dtvcbxLocation"
                ' The data folder on the chosen card is the location text with strFolderData
                ' appended, and the file list is rebuilt for that folder.
                Call FillFileBox(Me.dtvDBAdd.Items("dtvcbxLocation").Text & strFolderData)
        End Select
    End Sub

    Private Sub FillFileBox(ByVal Path As String)
        ' #Fuellt die erforderlichen Boxen mit Werten
        Dim f As String
        Dim dv As DataView
        Dim Dbs() As String

        Cursor.Current = Cursors.WaitCursor

        ' Cleared first so that switching cards never leaves files from the previous card in the
        ' list.
        CType(dtvDBAdd.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Clear()

        ' One view over the registered list is reused, and its filter is replaced for each file
        ' found.
        dv = New DataView(clsSettings.SafeGetList)

        Dbs = clsHelper.FindFilesInFolder(Path, strExtensionDatabaseSafe)

        ' # Safe-Tabellen durchsuchen und, wenn sie noch nicht gelistet sind in die ComboBox einfügen
        For Each f In Dbs
            With dv
                ' Matches the full path folder\file against the Path column, with quotes doubled
                ' so a name such as a'b becomes 'a''b' and keeps the filter valid; a count of zero
                ' means the file is not registered yet and is offered.
                .RowFilter = "Path = '" & Path.Replace("'", "''") & "\" & f.Replace("'", "''") & "'"

                If dv.Count <= 0 Then
                    CType(dtvDBAdd.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(f)
                End If
            End With
        Next

        ' Unprotected files go into the same list, and Closing tells the two kinds apart by their
        ' extension.
        Dbs = clsHelper.FindFilesInFolder(Path, strExtensionDatabaseUnSafe)

        ' # UnSafe-Tabellen durchsuchen und, wenn sie noch nicht gelistet sind in die ComboBox einfügen
        For Each f In Dbs
            With dv
                .RowFilter = "Path = '" & Path.Replace("'", "''") & "\" & f.Replace("'", "''") & "'"

                If dv.Count <= 0 Then
                    CType(dtvDBAdd.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Add(f)
                End If
            End With
        Next
        dv.Dispose()
        dv = Nothing

        If CType(dtvDBAdd.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).Items.Length > 0 Then
            dtvDBAdd.Items("dtvcbxFile").Enabled = True
            ' Going through -1 makes the move to 0 a real change even when 0 was already selected,
            ' so the first file ends up selected.
            CType(dtvDBAdd.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = -1
            CType(dtvDBAdd.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        Else
            dtvDBAdd.Items("dtvcbxFile").Enabled = False
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on every close; setting e.Cancel keeps the dialog open so the user can correct the
    ''' choice, while Cancel skips all checks.
    ''' </summary>
    Private Sub frm_DBAdd_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim DB As String
        Dim Safe As Boolean
        Dim Path As String

        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            GoTo UnloadNow
        End If

        If dtvDBAdd.Items("dtvcbxFile").Text = "" Then
            MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            e.Cancel = True
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' The protected extension is tested first; Replace strips "." plus the extension to give
        ' the database name, so a file Work with the protected extension yields DB Work and Safe
        ' True.
        If dtvDBAdd.Items("dtvcbxFile").Text.EndsWith("." & strExtensionDatabaseSafe) Then
            DB = dtvDBAdd.Items("dtvcbxFile").Text.Replace("." & strExtensionDatabaseSafe, "")
            Safe = True
        ElseIf dtvDBAdd.Items("dtvcbxFile").Text.EndsWith("." & strExtensionDatabaseUnSafe) Then
            DB = dtvDBAdd.Items("dtvcbxFile").Text.Replace("." & strExtensionDatabaseUnSafe, "")
            Safe = False
        Else
            Cursor.Current = Cursors.Default
            MessageBox.Show(intLT.getMessage("msgInf_NoDatabaseSelected"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            e.Cancel = True
            Exit Sub
        End If

        ' Built in the same folder\file shape that FillFileBox filters on, so a registered file
        ' drops out of the list next time.
        Path = dtvDBAdd.Items("dtvcbxLocation").Text & strFolderData & "\" & dtvDBAdd.Items("dtvcbxFile").Text

        Try
            ' A False result and an exception are handled alike: error notice, and the dialog
            ' stays open.
            If clsSettings.SafeAdd(DB, Path, Safe) = False Then
                Cursor.Current = Cursors.Default
                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            e.Cancel = True
            Exit Sub
        End Try

' Reached on Cancel and after a successful add, so the wait cursor is always reset before the form
' closes.
UnloadNow:
        Cursor.Current = Cursors.Default
    End Sub
End Class
