''' <summary>
''' Lets the user create a new item or edit an existing one. The form shows a category link, a card
''' link, and text fields whose count, labels and styles come from the chosen card's row in
''' clsSettings.CardsGetList. The constructor records the mode, category and record ID. On Load the
''' form subscribes to modMain's lock events, applies text, colors and toolbar, and then LoadData
''' fills the links and calls AddFields to build the fields. AddFields keeps the first three items
''' of dtvItem and rebuilds everything after them, carrying typed text over by position. Closing
''' requires the first field, saves through clsSafe.ItemAdd or ItemEdit and cancels the close on
''' failure, while a context menu and Ctrl shortcuts add clipboard and password-generator actions on
''' the selected field.
''' </summary>
Public Class frm_Item

#Region "Declaration"

#Region "Variables and Properties"

    ''' <summary>
    ''' Toolbar layout handed to FillToolBar on Load.
    ''' </summary>
    Dim ToolBarType As TBARTYPE
    Dim clsHelper As New int_pW_Helper
    ''' <summary>
    ''' Each dialog is created just before its ShowDialog call and disposed right after it returns.
    ''' </summary>
    Dim frmChoice As frm_Choice
    Dim frmPWGen As frm_PWGen

    ''' <summary>
    ''' Record loaded by clsSafe.ItemLoad and saved by ItemEdit; it is used only when bEdit is True.
    ''' </summary>
    Dim intEditID As Integer = 0
    ''' <summary>
    ''' Starting category for a new item; in edit mode the category comes from the loaded row
    ''' instead.
    ''' </summary>
    Dim intCatID As Integer = 0
    ''' <summary>
    ''' False builds a blank item and saves it with ItemAdd; True loads intEditID and saves it with
    ''' ItemEdit.
    ''' </summary>
    Dim bEdit As Boolean = False

#End Region

#End Region

#Region "Main Class Code"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region "New Form"

    ''' <summary>
    ''' Chains to the parameterless constructor so that InitializeComponent runs before the
    ''' arguments are stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal CategoryID As Integer, Optional ByVal Edit As Boolean = False, Optional ByVal RecordID As Integer = 0)
        MyClass.New()
        Me.ToolBarType = ToolBarType
        bEdit = Edit
        intEditID = RecordID
        intCatID = CategoryID
    End Sub

#Region "Load Form"

    ''' <summary>
    ''' Order matters: SetFocus on dtvtxtField00 only works after LoadData, because that item is
    ''' created by AddFields.
    ''' </summary>
    Private Sub frm_Item_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        '-- Declare the event
        AddHandler modMain.Locked, AddressOf LockScreen
        AddHandler modMain.UnLocked, AddressOf UnlockScreen


        '--Load Text
        LoadText()

        '--Load colors
        LoadColors()

        '--Fill the toolbar
        FillToolBar(tbarMain, ToolBarType)

        '--Load Data
        LoadData()

        '-- Set focus
        dtvItem.Items("dtvtxtField00").SetFocus()

        '-- default cursor
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Screen"

    ''' <summary>
    ''' Any exception while changing the panel's visibility is ignored.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlItem.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlItem.Visible = True
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Initialize colors and text"

    Private Sub LoadColors()
        Me.BackColor = wkBackColor


        pnlCaption.BackColor = wkMenuColor
        pnlItem.BackColor = wkBackColor

        dtvItem.BackColor = wkBackColor
    End Sub

    Private Sub LoadText()
        With intLT
            dtvItem.Items.Item("dtvlnkCategory").Label = .getMessage("dtvItemlnkCategory")
            dtvItem.Items.Item("dtvlnkCard").Label = .getMessage("dtvItemlnkCard")

            mitCopy.Text = .getMessage("mitCopy")
            mitCut.Text = .getMessage("mitCut")
            mitPaste.Text = .getMessage("mitPaste")
            mitPWGen.Text = .getMessage("mitPWGen")
        End With
    End Sub

#End Region

#Region "Initialize Fields-Data"

    ''' <summary>
    ''' Rebuilds the card fields after the first three fixed items and returns the card's
    ''' FieldCount. Old text is kept by position: switching from a 5-field card to a 3-field card
    ''' keeps the texts of fields 0 to 2 and drops those of fields 3 and 4.
    ''' </summary>
    Private Function AddFields(ByVal Card As String) As Integer

        Dim i As Integer
        ' Holds the old text of up to 20 fields, indexed by field number.
        Dim strValues(19) As String
        Dim View As New DataView(clsSettings.CardsGetList)
        ' Single quotes are doubled so that a card name containing an apostrophe stays a valid
        ' RowFilter literal.
        View.RowFilter = "Name = '" & Card.Replace("'", "''") & "'"

        ' An unknown card name falls back to the card named by the localized "lblStandard" text.
        If View.Count = 0 Then
            View.RowFilter = "Name = '" & intLT.getMessage("lblStandard").Replace("'", "''") & "'"
        End If

        With dtvItem
            ' The view is hidden during the rebuild and shown again once the new fields are in
            ' place.
            .Visible = False

            ' Item i maps to field i-3, because the first three items are fixed and never rebuilt.
            For i = 3 To .Items.Count - 1
                strValues(i - 3) = .Items(i).Text
            Next
            ' The loop bounds are evaluated once, so with 8 items this removes the last item 5
            ' times and leaves the 3 fixed ones.
            For i = 3 To .Items.Count - 1
                .Items.RemoveAt(.Items.Count - 1)
            Next

            ' For each field, the TypeNN column picks the style and the FieldNN column gives the
            ' label, with a colon appended.
            For i = 0 To CInt(View(0).Item("FieldCount")) - 1
                Select Case View(0).Item("Type" & i.ToString.PadLeft(2, "0"c))
                    Case 0
                        ' Type 0 is a single-line field of up to 255 characters.
                        Dim itmNew As New Resco.Controls.ItemTextBox
                        With itmNew
                            .Height = 16
                            .MaxLength = 255
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = View(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                            .Text = strValues(i)
                        End With
                        .Items.Add(itmNew)
                    Case 1
                        ' Type 1 is a three-line-high, word-wrapped, scrolling field of up to 512
                        ' characters.
                        Dim itmNew As New Resco.Controls.ItemTextBox
                        With itmNew
                            .Height = 48
                            .MaxLength = 512
                            .ScrollBars = ScrollBars.Vertical
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .WordWrap = True
                            .MultiLine = True
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = View(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                            .Text = strValues(i)
                        End With
                        .Items.Add(itmNew)
                    Case 2
                        ' Type 2 is a single-line field with an italic label.
                        Dim itmNew As New Resco.Controls.ItemTextBox
                        With itmNew
                            .Height = 16
                            .MaxLength = 512
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Italic)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = View(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                            .Text = strValues(i)
                        End With
                        .Items.Add(itmNew)
                    Case 3
                        Dim itmNew As New Resco.Controls.ItemTextBox
                        With itmNew
                            .Height = 16
                            .MaxLength = 512
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Underline)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = View(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                            If strValues(i) = "" Then
                                .Text = "http://"
                            Else
                                .Text = strValues(i)
                            End If

                        End With
                        .Items.Add(itmNew)

                    Case 4
                        ' Type 4 is a single-line field with a bold label.
                        Dim itmNew As New Resco.Controls.ItemTextBox
                        With itmNew
                            .Height = 16
                            .MaxLength = 512
                            .LabelAlignment = HorizontalAlignment.Left
                            .LabelFont = New Font("Tahoma", 9, FontStyle.Bold)
                            .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                            .Name = "dtvtxtField" & i.ToString.PadLeft(2, "0"c)
                            .Label = View(0).Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                            .Text = strValues(i)

                        End With

                        .Items.Add(itmNew)
                End Select
            Next

            ' Callers use this count as the loop bound when addressing fields by their two-digit
            ' names.
            AddFields = CInt(View(0).Item("FieldCount"))
            View.Dispose()
            .Visible = True
        End With
    End Function

    ''' <summary>
    ''' Fills the links and fields for the current mode; it runs once from Load.
    ''' </summary>
    Private Sub LoadData()
        Dim drowItem As DataRow
        Dim i As Integer

        If bEdit = False Then
            '-- NEW
            lblItemCaption.Text = intLT.getMessage("lblItemCaption_New")

            '-- Char
            dtvItem.Items.Item("dtvlnkCategory").Tag = intCatID
            ' The card link's Text is passed ByRef to GetCategory, so VB writes the category's
            ' default card back into it, and the next line then builds that card's fields.
            dtvItem.Items.Item("dtvlnkCategory").Text = GetCategory(intCatID, dtvItem.Items.Item("dtvlnkCard").Text)

            '-- Create fields with standard card
            AddFields(dtvItem.Items.Item("dtvlnkCard").Text)

            ' The placeholder title is fully selected so that the first keystroke replaces it.
            dtvItem.Items("dtvtxtField00").Text = intLT.getMessage("lblNewItem")
            CType(dtvItem.Items("dtvtxtField00"), Resco.Controls.ItemTextBox).SelectionStart = 0
            CType(dtvItem.Items("dtvtxtField00"), Resco.Controls.ItemTextBox).SelectionLength = CType(dtvItem.Items("dtvtxtField00"), Resco.Controls.ItemTextBox).Text.Length

        Else
            '-- EDIT
            lblItemCaption.Text = intLT.getMessage("lblItemCaption_Edit")

            '-- Get DataRow
            drowItem = clsSafe.ItemLoad(intEditID)

            '-- Set Variables
            dtvItem.Items.Item("dtvlnkCategory").Tag = drowItem.Item(1)
            ' Column 1 of the loaded row is the category ID, kept in Tag for saving; column 2 is
            ' the card name.
            dtvItem.Items.Item("dtvlnkCategory").Text = GetCategory(CInt(drowItem.Item(1)))
            dtvItem.Items.Item("dtvlnkCard").Text = CStr(drowItem.Item(2))

            '-- Create fields with standard card
            '-- Set text for items
            For i = 0 To AddFields(CStr(drowItem.Item(2))) - 1
                ' Each dtvtxtFieldNN receives the row's FieldNN column; for example, with
                ' FieldCount 3 it fills Field00 to Field02.
                dtvItem.Items.Item("dtvtxtField" & i.ToString.PadLeft(2, "0"c)).Text = drowItem.Item("Field" & i.ToString.PadLeft(2, "0"c)).ToString
            Next i
        End If
    End Sub

#Region "Load Category"

    ''' <summary>
    ''' Returns the name of the category with the given ID and writes that category's CardDefault
    ''' into DefaultCard. If no category has that ID, View(0) throws.
    ''' </summary>
    Private Function GetCategory(ByVal ID As Integer, Optional ByRef DefaultCard As String = Nothing) As String
        Dim View As New DataView(clsSafe.CategoryList)

        Dim Settings As New DataView(clsSettings.CardsGetList)

        View.RowFilter = "ID = " & ID.ToString

        DefaultCard = CStr(View(0).Item("CardDefault"))
        ' Quotes are doubled for the RowFilter literal, as in AddFields.
        Settings.RowFilter = "Name = '" & DefaultCard.Replace("'", "''") & "'"

        GetCategory = CStr(View(0).Item("Name"))
        Settings.Dispose()
        View.Dispose()

    End Function

#End Region

#End Region

#End Region

#Region "Events"

#Region "Toolbar"

    ''' <summary>
    ''' Buttons are identified by their image index, compared with TBARITEM values.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            Case TBARITEM.CANCEL
                ' Setting DialogResult closes the modal form and raises Closing, which decides
                ' whether the form really closes and saves.
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Case TBARITEM.OK
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Case TBARITEM.HELP
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)

                ' When SAFE is set, the help screen uses the toolbar with a lock button and adds a
                ' help entry for it.
                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKADDHELPLOCK, "lblHelpCaption", New String() {"Help_Item1", "Help_Item2", "Help_Item3", "Help_Item4", "Help_Item5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKADDHELP, "lblHelpCaption", New String() {"Help_Item1", "Help_Item2", "Help_Item3", "Help_Item4", "Help_Item5", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If

                ' Clears the pushed state of the third button after the help screen returns.
                tbarMain.Buttons.Item(2).Pushed = False

            Case TBARITEM.LOCK
                modMain.Lock()
        End Select
    End Sub

#End Region

#Region "Items"

    ''' <summary>
    ''' sipMain is enabled only while a field has focus, and the next handler disables it again.
    ''' </summary>
    Private Sub dtvItem_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvItem.ItemGotFocus
        If sipMain.Enabled = False Then
            sipMain.Enabled = True
        End If
    End Sub

    Private Sub dtvItem_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvItem.ItemLostFocus
        If sipMain.Enabled = True Then sipMain.Enabled = False
    End Sub

    Private Sub dtvItem_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvItem.ItemClick
        Select Case e.Name
            Case "dtvlnkCategory"
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                If clsSafe.SAFE = True Then
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Category, True)
                Else
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Category, True)
                End If

                ' Only a Yes result from the chooser changes the category; any other result leaves
                ' it unchanged.
                If frmChoice.ShowDialog() = System.Windows.Forms.DialogResult.Yes Then
                    dtvItem.Items.Item("dtvlnkCategory").Text = frmChoice.strID
                    ' The Tag holds the category ID that Closing passes to ItemAdd or ItemEdit.
                    dtvItem.Items.Item("dtvlnkCategory").Tag = frmChoice.iID
                    dtvItem.Items("dtvtxtField00").SetFocus()
                End If
                frmChoice.Dispose()

            Case "dtvlnkCard"
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                If clsSafe.SAFE = True Then
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Card, True)
                Else
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, True)
                End If

                If frmChoice.ShowDialog() = System.Windows.Forms.DialogResult.Yes Then
                    dtvItem.Items.Item("dtvlnkCard").Text = frmChoice.strID
                    ' Rebuilds the fields for the new card, keeping the entered text by field
                    ' position.
                    AddFields(dtvItem.Items.Item("dtvlnkCard").Text)
                    dtvItem.Items("dtvtxtField00").SetFocus()
                End If
                frmChoice.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' Handles every close, including those triggered by setting DialogResult on the toolbar.
    ''' </summary>
    Private Sub frm_Item_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While the application is locked the form refuses to close.
        If clsSafe.LOCKED = True Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        ElseIf Me.DialogResult <> System.Windows.Forms.DialogResult.Cancel Then
            ' The first field must not be empty; the form stays open and focus returns to it.
            If dtvItem.Items.Item("dtvtxtField00").Text = "" Then
                ' Replace removes every colon from the formatted message, including the one ending
                ' the label.
                MessageBox.Show(String.Format(intLT.getMessage("msgInf_EnterValueFor"), dtvItem.Items("dtvtxtField00").Label).Replace(":", ""), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvItem.Items("dtvtxtField00").SetFocus()
            Else
                '-- Create Cursor
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                ' One slot per card field: with 8 items there are 5 slots, read from dtvtxtField00
                ' to dtvtxtField04.
                Dim strFields(dtvItem.Items.Count - 3 - 1) As String
                Dim i As Integer

                '-- Load Data
                For i = 0 To strFields.Length - 1
                    strFields(i) = dtvItem.Items("dtvtxtField" & i.ToString.PadLeft(2, "0"c)).Text
                Next

                Select Case bEdit
                    Case False
                        ' A failed save shows an error and keeps the form open so the user can
                        ' retry.
                        If clsSafe.ItemAdd(CInt(dtvItem.Items.Item("dtvlnkCategory").Tag), dtvItem.Items.Item("dtvlnkCard").Text, strFields) = False Then
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            dtvItem.Items("dtvtxtField00").SetFocus()
                        End If
                    Case True
                        If clsSafe.ItemEdit(intEditID, CInt(dtvItem.Items.Item("dtvlnkCategory").Tag), dtvItem.Items.Item("dtvlnkCard").Text, strFields) = False Then
                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            e.Cancel = True
                            dtvItem.Items("dtvtxtField00").SetFocus()
                        End If
                End Select

                '-- Default Cursor
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

#End Region

#End Region

#Region "Context Menu"

#Region "Click Events"

    Private Sub mitCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitCopy.Click
        ' Copies the selected text of the selected field to the clipboard.
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText)
    End Sub

    Private Sub mitCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitCut.Click
        ' Copies the selection to the clipboard, then deletes it from the field.
        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText)
        CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText = ""
    End Sub

    Private Sub mitPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitPaste.Click
        If CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectionLength > 0 Then
            ' With a selection, clipboard text replaces the selected text: "abc" with "b" selected
            ' and "X" on the clipboard becomes "aXc". Without a selection, the text is appended at
            ' the end, not at the caret.
            CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText = OpenNETCF.Windows.Forms.Clipboard.GetClipboardText()
        Else
            dtvItem.SelectedItem.Text = dtvItem.SelectedItem.Text & OpenNETCF.Windows.Forms.Clipboard.GetClipboardText()
        End If
    End Sub

#End Region

#Region "Popup"

    ''' <summary>
    ''' Menu items are enabled to match the selected field's selection and the clipboard's contents.
    ''' </summary>
    Private Sub mnuCtx_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCtx.Popup
        If dtvItem.SelectedItem Is Nothing Then
            mitCopy.Enabled = False
            mitCut.Enabled = False
            mitPaste.Enabled = False
            mitPWGen.Enabled = False
        Else
            ' VB compares strings with Nothing as if it were "", so an empty selection disables
            ' Copy and Cut.
            If CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText <> Nothing Then
                mitCopy.Enabled = True
                mitCut.Enabled = True
            Else
                mitCopy.Enabled = False
                mitCut.Enabled = False
            End If
            Try
                ' If reading the clipboard throws, Paste is disabled as if the clipboard were
                ' empty.
                If OpenNETCF.Windows.Forms.Clipboard.GetClipboardText <> "" Then
                    mitPaste.Enabled = True
                Else
                    mitPaste.Enabled = False
                End If
            Catch ex As Exception
                mitPaste.Enabled = False
            End Try
            mitPWGen.Enabled = True
        End If
    End Sub

#End Region

#Region "Menu"

    ''' <summary>
    ''' Opens the password generator and writes its result over the whole text of the field that was
    ''' selected.
    ''' </summary>
    Private Sub mitPWGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitPWGen.Click
        Dim itmSelected As Resco.Controls.Item

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If clsSafe.SAFE = True Then
            frmPWGen = New frm_PWGen(TBARTYPE.BACKHELPLOCK)
        Else
            frmPWGen = New frm_PWGen(TBARTYPE.BACKHELP)
        End If

        ' The selection is saved before the dialog and restored after it, so the password goes
        ' into the field chosen when the menu opened.
        itmSelected = dtvItem.SelectedItem
        frmPWGen.ShowDialog()

        dtvItem.SelectedItem = itmSelected

        ' An empty result leaves the field unchanged.
        If frmPWGen.strGeneratedPassword <> "" Then dtvItem.SelectedItem.Text = frmPWGen.strGeneratedPassword

        frmPWGen.Dispose()
    End Sub

#End Region

#End Region

#Region "Shortcuts"

    ''' <summary>
    ''' Ctrl shortcuts act only when a field is selected.
    ''' </summary>
    Private Sub dtvItem_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtvItem.KeyDown
        If Not dtvItem.SelectedItem Is Nothing AndAlso e.Control = True Then
            Select Case e.KeyCode
                ' Ctrl+A selects all text in the selected field.
                Case Keys.A
                    CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectionStart = 0
                    CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectionLength = CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).Text.Length
                    e.Handled = True
                Case Keys.C
                    ' With no selection, Ctrl+C and Ctrl+X are left unhandled.
                    If CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText <> Nothing Then
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText)
                        e.Handled = True
                    End If
                Case Keys.X
                    If CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText <> Nothing Then
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText)
                        CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText = ""
                        e.Handled = True
                    End If
                Case Keys.V
                    Try
                        If OpenNETCF.Windows.Forms.Clipboard.GetClipboardText <> "" Then
                            ' Ctrl+V pastes the same way as the Paste menu item: it replaces the
                            ' selection, or appends at the end when nothing is selected.
                            If CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectionLength > 0 Then
                                CType(dtvItem.SelectedItem, Resco.Controls.ItemTextBox).SelectedText = OpenNETCF.Windows.Forms.Clipboard.GetClipboardText()
                            Else
                                dtvItem.SelectedItem.Text = dtvItem.SelectedItem.Text & OpenNETCF.Windows.Forms.Clipboard.GetClipboardText()
                            End If
                        End If
                    Catch exp As Exception

                    End Try
                    ' Ctrl+V is marked handled even when the clipboard is empty or reading it
                    ' fails.
                    e.Handled = True
            End Select
        End If
    End Sub

#End Region

End Class
