Imports myCodes.modMain

Partial Public Class frm_Cards

    ''' <summary>
    ''' Chosen by the caller and handed to FillToolBar on load; it decides which toolbar buttons the
    ''' form shows.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper
    Private frmIcons As frm_Icons
    ''' <summary>
    ''' An empty string means a new card template is being created; any other value is the record ID
    ''' of the template being edited, and it decides whether closing calls CardsAddCard or
    ''' CardsEditCard.
    ''' </summary>
    Private strEditID As String = ""
    ''' <summary>
    ''' Only LoadData's edit path sets this, from the stored FieldCount; it is passed to
    ''' CardsEditCard next to the new field arrays, so it must keep the count the template had
    ''' before editing.
    ''' </summary>
    Private intOldFieldCount As Integer = 0

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Passing no RecordID leaves strEditID empty, so the form opens in add mode.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, Optional ByVal RecordID As String = "")

        Me.New()
        Me.ToolBarType = ToolBarType
        Me.strEditID = RecordID

    End Sub

    ''' <summary>
    ''' AddFields must run before LoadData, because LoadData looks up the dtvcbxFieldTypeNN and
    ''' dtvtxtFieldTitleNN items by name, and those items exist only after AddFields has built them.
    ''' </summary>
    Private Sub frm_Cards_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        LoadText()
        LoadColors()
        FillToolBar(Me.tbarMain, Me.ToolBarType)
        AddFields()

        LoadData(strEditID)

        dtvCards.Items("dtvtxtName").SetFocus()

        Cursor.Current = Cursors.Default

	End Sub

    ''' <summary>
    ''' Raised by the shared Locked event; hiding pnlCards hides the caption and all card data
    ''' together, and any exception is swallowed.
    ''' </summary>
    Private Sub LockScreen()

        Try
            pnlCards.Visible = False
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The opposite of LockScreen, run on the UnLocked event; it shows the panel again.
    ''' </summary>
    Private Sub UnlockScreen()

        Try
            pnlCards.Visible = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub LoadColors()

        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlCards.BackColor = wkBackColor
	    Me.dtvCards.BackColor = wkBackColor

    End Sub

    ''' <summary>
    ''' Only the three items defined in the designer get their labels here; the 20 field rows take
    ''' their labels from intLT inside AddFields.
    ''' </summary>
    Private Sub LoadText()

        With intLT
			dtvCards.Items("dtvtxtName").Label = .getMessage("dtvCardstxtName")
			dtvCards.Items("dtvlnkIcon").Label = .getMessage("dtvCardslnkIcon")
            dtvCards.Items("dtvcbxFields").Label = .getMessage("dtvCardscbxFields")
        End With

	End Sub

    ''' <summary>
    ''' Builds all 20 field rows up front, so changing the field count later only toggles
    ''' visibility. Each row is a type combo, a title box and a 4-pixel spacer, and every item name
    ''' ends in the two-digit, zero-padded index: for i = 4 the names are dtvcbxFieldType04,
    ''' dtvtxtFieldTitle04 and Delimiter04, and the labels read "… 5:".
    ''' </summary>
    Private Sub AddFields()

        With dtvCards
            ' The view is hidden while the 60 items are added and is shown again at the end of the
            ' method.
            .Visible = False

            For i As Integer = 0 To 19
                Dim newComboBox As New Resco.Controls.ItemComboBox
                With newComboBox
                    .Height = 16
                    .LabelAlignment = HorizontalAlignment.Left
                    .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                    .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                    .DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
                    .Name = "dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)
                    .Label = intLT.getMessage("dtvCardscbxFieldType") + " " + CStr(i + 1) + ":"
                    ' The order of these five entries sets the type codes used elsewhere: 0
                    ' standard, 1 multiline, 2 value, 3 URL, 4 password. The closing check and the
                    ' stored TypeNN values rely on this order.
                    .Add(intLT.getMessage("lblCardFieldStandard"))
                    .Add(intLT.getMessage("lblCardFieldMultiline"))
                    .Add(intLT.getMessage("lblCardFieldValue"))
                    .Add(intLT.getMessage("lblCardFieldURL"))
                    .Add(intLT.getMessage("lblCardFieldPassword"))
                    .SelectedIndex = 0
                End With
                Dim newTextBox As New Resco.Controls.ItemTextBox
                With newTextBox
                    .Height = 16
                    .LabelAlignment = HorizontalAlignment.Left
                    ' Field titles are limited to 12 characters, while the card name set in the
                    ' designer allows 256.
                    .MaxLength = 12
                    .LabelFont = New Font("Tahoma", 9, FontStyle.Regular)
                    .TextFont = New Font("Tahoma", 9, FontStyle.Regular)
                    .Name = "dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)
                    .Label = intLT.getMessage("dtvCardstxtFieldTitle") + " " + CStr(i + 1) + ":"
                    .Text = intLT.getMessage("lblField") + " " + CStr(i + 1)
                End With
                Dim newItem As New Resco.Controls.Item

                newItem.Height = 4
                newItem.ItemBorder = Resco.Controls.ItemBorder.None
                newItem.Name = "Delimiter" + i.ToString.PadLeft(2, "0"c)

                .Items.Add(newComboBox)
                .Items.Add(newTextBox)
                .Items.Add(newItem)

                ' Only the first three rows start visible; after that the dtvcbxFields branch of
                ' ItemChanged sets visibility to match the chosen count.
                If i < 3 Then
                    .Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)).Visible = True
                    .Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Visible = True
                    .Items("Delimiter" + i.ToString.PadLeft(2, "0"c)).Visible = True
                Else
                    .Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)).Visible = False
                    .Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Visible = False
                    .Items("Delimiter" + i.ToString.PadLeft(2, "0"c)).Visible = False
                End If
            Next

            .Visible = True
        End With

    End Sub

    ''' <summary>
    ''' In add mode this fills defaults. In edit mode it copies one DataRow from
    ''' clsSettings.CardsGetCard into the items, reading the columns TypeNN and FieldNN for each row
    ''' below FieldCount.
    ''' </summary>
    Private Sub LoadData(ByVal RecordID As String)

        If RecordID = "" Then

            'Neues Kartenset erstellen
            lblCardsCaption.Text = intLT.getMessage("lblCardsCaption_Add")
            dtvCards.Items("dtvtxtName").Text = intLT.getMessage("lblNewCard")
            ' The count list starts at "2", so index 1 selects 3 fields; row 1 defaults to type 1
            ' (multiline) and row 2 to type 2 (value), which means a new template already meets
            ' the rule of at least one value field.
            DirectCast(dtvCards.Items("dtvcbxFields"), Resco.Controls.ItemComboBox).SelectedIndex = 1
            DirectCast(dtvCards.Items("dtvcbxFieldType01"), Resco.Controls.ItemComboBox).SelectedIndex = 1
            DirectCast(dtvCards.Items("dtvcbxFieldType02"), Resco.Controls.ItemComboBox).SelectedIndex = 2
            ' Selecting the whole default name lets the first keystroke replace it.
            DirectCast(dtvCards.Items("dtvtxtName"), Resco.Controls.ItemTextBox).SelectionStart = 0
            DirectCast(dtvCards.Items("dtvtxtName"), Resco.Controls.ItemTextBox).SelectionLength = DirectCast(dtvCards.Items("dtvtxtName"), Resco.Controls.ItemTextBox).Text.Length
        Else

            'Kartenset bearbeiten
            lblCardsCaption.Text = intLT.getMessage("lblCardsCaption_Edit")
            Dim CardsTyp As DataRow = clsSettings.CardsGetCard(RecordID)

            With dtvCards
                .Items("dtvtxtName").Text = CardsTyp("Name").ToString
                .Items("dtvlnkIcon").Text = CardsTyp("Icon").ToString
                .Items("dtvcbxFields").Text = CardsTyp("FieldCount").ToString

                intOldFieldCount = CInt(CardsTyp("FieldCount"))

                For i As Integer = 0 To intOldFieldCount - 1
                    ' The stored type number is used directly as the combo index, so it has to
                    ' fall in the 0–4 range of the five entries added in AddFields.
                    DirectCast(.Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)), Resco.Controls.ItemComboBox).SelectedIndex = CInt(CardsTyp("Type" + i.ToString.PadLeft(2, "0"c)))
                    .Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Text = CStr(CardsTyp("Field" + i.ToString.PadLeft(2, "0"c)))
                Next
            End With
        End If

    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        ' Buttons are told apart by their image index compared with TBARITEM values, not by their
        ' position.
        Select Case e.Button.ImageIndex

            Case TBARITEM.CANCEL
                Me.DialogResult = DialogResult.Cancel

            Case TBARITEM.OK
                Me.DialogResult = DialogResult.OK

            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' When clsSafe.SAFE is set, help uses the toolbar that has a lock button and adds
                ' the Help_cmdLock page; otherwise both are left out.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", New String() {"Help_Cards1", "Help_Cards2", "Help_Cards3", "Help_Cards4", "Help_Cards5", "Help_Cards6", "Help_Cards7", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", New String() {"Help_Cards1", "Help_Cards2", "Help_Cards3", "Help_Cards4", "Help_Cards5", "Help_Cards6", "Help_Cards7", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}, False, False)
                End If
                ' Resets the pushed state of the button at index 2 after the help window returns.
                tbarMain.Buttons(2).Pushed = False

            Case TBARITEM.LOCK
                Lock()

        End Select

	End Sub

    ''' <summary>
    ''' The soft input panel is turned on whenever a detail item gets focus and off when it loses
    ''' focus, so it shows only while an item is being edited.
    ''' </summary>
    Private Sub dtvCards_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemGotFocus

        If Not sipMain.Enabled Then sipMain.Enabled = True

    End Sub

    Private Sub dtvCards_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemLostFocus

        If sipMain.Enabled Then
            sipMain.Enabled = False
        End If

    End Sub

    Private Sub dtvCards_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemChanged

        ' Only a text of length 1 is changed, so just the first character typed into an empty box
        ' is capitalised: "a" becomes "A", and "ab" is left as it is.
        If TypeOf e.item Is Resco.Controls.ItemTextBox Then
            If e.item.Text.Length = 1 Then
                'Großschreiben
                e.item.Text = e.item.Text.ToUpper
            End If
        End If

        Select Case e.Name
            Case "dtvcbxFields"
                With dtvCards
                    For i As Integer = 0 To 19
                        ' The count text is compared as a number: for "5", rows 0–4 are shown and
                        ' rows 5–19 are hidden.
                        If i < CDbl(e.item.Text) Then

                            .Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)).Visible = True
                            .Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Visible = True
							.Items("Delimiter" + i.ToString.PadLeft(2, "0"c)).Visible = True

                        Else

                            .Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)).Visible = False
                            .Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Visible = False
							.Items("Delimiter" + i.ToString.PadLeft(2, "0"c)).Visible = False
                        End If
                    Next

                    ' After every count change, the first row is forced to type 0 (standard),
                    ' greyed out and disabled, so the user cannot change its type.
                    DirectCast(.Items("dtvcbxFieldType00"), Resco.Controls.ItemComboBox).SelectedIndex = 0
                    DirectCast(.Items("dtvcbxFieldType00"), Resco.Controls.ItemComboBox).TextForeColor = Color.DarkGray
                    .Items("dtvcbxFieldType00").Enabled = False
                    .Items("dtvtxtFieldTitle00").SetFocus()
                End With

        End Select

    End Sub

    ''' <summary>
    ''' Only a click on the icon link does anything. It opens frm_Icons with the current icon name
    ''' and copies back strIconName only when the dialog returns OK.
    ''' </summary>
    Private Sub dtvCards_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCards.ItemClick

        If e.Name = "dtvlnkIcon" Then
            Cursor.Current = Cursors.WaitCursor
            If clsSafe.SAFE Then
                frmIcons = New frm_Icons(TBARTYPE.BACKHELPLOCK, dtvCards.Items("dtvlnkIcon").Text)
            Else
                frmIcons = New frm_Icons(TBARTYPE.BACKHELP, dtvCards.Items("dtvlnkIcon").Text)
            End If

            If frmIcons.ShowDialog() = DialogResult.OK Then
                dtvCards.Items("dtvlnkIcon").Text = frmIcons.strIconName
                dtvCards.Items("dtvtxtFieldTitle00").SetFocus()
            Else
                dtvCards.Items("dtvtxtName").SetFocus()
            End If

            ' The icon form is created again on each click and disposed here, whatever the dialog
            ' returned.
            frmIcons.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Every close goes through here. While the program is locked, closing is refused with a sound;
    ''' a Cancel result closes without any checks. An OK result is checked in order (name, icon,
    ''' field titles, value fields) and then saved, and each failure sets e.Cancel and moves focus
    ''' to the item at fault.
    ''' </summary>
    Private Sub frm_Cards_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            If Me.DialogResult = DialogResult.Cancel Then
                Exit Sub
            End If

            If dtvCards.Items("dtvtxtName").Text = "" Then
                MessageBox.Show(intLT.getMessage("msgInf_NoCardName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvCards.Items("dtvtxtName").SetFocus()
            Else
                ' The icon question comes up only for a new card with an empty icon. Answering OK
                ' goes on and saves with the empty icon text; Cancel keeps the form open.
                If strEditID = "" And dtvCards.Items("dtvlnkIcon").Text = "" AndAlso MessageBox.Show(intLT.getMessage("msgInf_StandardIcon"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                    e.Cancel = True
                Else
                    ' Both arrays hold exactly the chosen count: for "4" their indices run from 0
                    ' to 3, matching the visible rows, while hidden rows are ignored.
                    Dim strFieldTitles(CInt(dtvCards.Items("dtvcbxFields").Text) - 1) As String
                    Dim intFieldTypes(CInt(dtvCards.Items("dtvcbxFields").Text) - 1) As Integer
                    Dim intValueFields As Integer = 0

                    For i As Integer = 0 To CInt(dtvCards.Items("dtvcbxFields").Text) - 1
                        ' The loop stops at the first empty title, so only that row is reported
                        ' and focused.
                        If dtvCards.Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Text = "" Then
                            MessageBox.Show(String.Format(intLT.getMessage("msgInf_NoFieldTitle"), (i + 1).ToString), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
							e.Cancel = True
                            dtvCards.Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).SetFocus()
                            Exit Sub
                        Else
                            ' Types 2 (value) and 4 (password) count as value fields, and the
                            ' template needs at least one of them.
                            If DirectCast(dtvCards.Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)), Resco.Controls.ItemComboBox).SelectedIndex = 2 Or DirectCast(dtvCards.Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)), Resco.Controls.ItemComboBox).SelectedIndex = 4 Then intValueFields += 1
                            strFieldTitles(i) = dtvCards.Items("dtvtxtFieldTitle" + i.ToString.PadLeft(2, "0"c)).Text
                            intFieldTypes(i) = DirectCast(dtvCards.Items("dtvcbxFieldType" + i.ToString.PadLeft(2, "0"c)), Resco.Controls.ItemComboBox).SelectedIndex
                        End If
                    Next

                    If intValueFields < 1 Then
                        MessageBox.Show(intLT.getMessage("msgInf_NoValueFields"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
						e.Cancel = True
                        dtvCards.Items("dtvtxtFieldTitle01").SetFocus()
                    Else
                        Cursor.Current = Cursors.WaitCursor
                        ' A false result from CardsAddCard is reported as a card that already
                        ' exists, and a false result from CardsEditCard as a general error; in
                        ' both cases the form stays open with focus on the name.
                        If strEditID = "" Then
                            If Not clsSettings.CardsAddCard(dtvCards.Items("dtvtxtName").Text, dtvCards.Items("dtvlnkIcon").Text, strFieldTitles, intFieldTypes) Then
                                MessageBox.Show(intLT.getMessage("msgInf_CardExists"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                dtvCards.Items("dtvtxtName").SetFocus()
                            End If
                        Else
                            If Not clsSettings.CardsEditCard(strEditID, intOldFieldCount, dtvCards.Items("dtvtxtName").Text, dtvCards.Items("dtvlnkIcon").Text, strFieldTitles, intFieldTypes) Then
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                                dtvCards.Items("dtvtxtName").SetFocus()
                            End If
                        End If
                        Cursor.Current = Cursors.Default
                    End If
                End If
            End If
        End If

    End Sub

End Class
