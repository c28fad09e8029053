' A dialog for adding a new category or editing an existing one, with a name, a description and a
' linked card. The constructor fixes the toolbar type, the edit mode and the record ID. The Load
' handler then fills the labels, the colours, the toolbar and the field values in that order. The
' toolbar buttons only set DialogResult, which closes the form. The Closing handler then checks
' the input and writes through clsSafe, and it cancels the close whenever a check or a save fails,
' so the dialog stays open until it saves or the user cancels.
Imports Resco.Controls
Imports System.Data 'Namespace for DataRowState
Imports System.Data.Common 'Namespace for SQL Commands
Imports System.Data.SqlServerCe 'Namespace für SQL Server CE
Imports System.Drawing 'Ermöglicht Datentyp Size
Imports cylaRia.cls
Imports myCodes.clsData
Imports myCodes.clsSecurity
Imports myCodes.clsLanguageText
Imports myCodes.Util.Helper

Public Class frm_Category

#Region " Declares "

    Private ToolBarType As TBARTYPE

    Private clsHelper As New int_pW_Helper
    Private frmChoice As frm_Choice
    ''' <summary>
    ''' The record to load and save in edit mode. The default of 0 is only read when bEdit is True.
    ''' </summary>
    Private intEditID As Integer = 0
    Private bEdit As Boolean = False
    ''' <summary>
    ''' The card text as loaded in edit mode. The Closing handler compares it with the current card
    ''' to decide whether to ask about moving the card.
    ''' </summary>
    Private strCardPrevious As String

#End Region

#Region " Constructor Overloads "

    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Edit As Boolean, Optional ByVal RecordID As Integer = 0)
        ' Runs the parameterless constructor first, so the form's controls exist before the fields
        ' below are set.
        Me.New()
        Me.ToolBarType = ToolBarType
        Me.intEditID = RecordID
        Me.bEdit = Edit
    End Sub

#End Region

#Region " Form Events "
    Private Sub frm_Category_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        'aufrufen von Event aus modMain
        AddHandler Locked, AddressOf LockScreen
        ' These handlers hide and show the category panel while the screen is locked.
        AddHandler UnLocked, AddressOf UnlockScreen

        LoadText()
        LoadColors()
        FillToolBar(Me.tbarMain, Me.ToolBarType) 'Symbolleiste bestücken
        ' Runs after FillToolBar and LoadText, so the toolbar and labels are ready before any
        ' values are shown.
        LoadData(Me.intEditID)

        dtvCategory.Items("dtvtxtName").SetFocus()

        Cursor.Current = Cursors.Default

    End Sub
    Private Sub LockScreen()
        ' Any exception from changing visibility is swallowed here, so the lock event's raiser
        ' never sees it.
        Try
            Me.pnlCategory.Visible = False
        Catch exVisible As Exception

        End Try

    End Sub
    Private Sub UnlockScreen()
        Try
            Me.pnlCategory.Visible = True
        Catch exVisible As Exception

        End Try
    End Sub
#End Region

#Region " Procedures "

    Private Sub LoadColors()

        Me.BackColor = wkBackColor

        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlCategory.BackColor = WkBackColor
        Me.dtvCategory.BackColor = WkBackColor

    End Sub

    Private Sub LoadText()

        'Lädt den entsprechenden Text in das Formular
        With intLT
            Me.dtvCategory.Items("dtvtxtName").Label = .getMessage("dtvCategorytxtName")
            Me.dtvCategory.Items("dtvtxtDescription").Label = .getMessage("dtvCategorytxtDescription")
            Me.dtvCategory.Items("dtvlnkCard").Label = .getMessage("dtvCategorylnkCard")

        End With

    End Sub

    Private Sub LoadData(ByVal RecordID As Integer)

        Dim drwSet As DataRow

        If Not bEdit Then 'Neue Kategorie erfassen
            Me.lblCategoryCaption.Text = intLT.getMessage("lblCategoryCaption_Add")
            ' Fills the name with a localized placeholder and selects all of it, so the first
            ' keystroke replaces the placeholder.
            Me.dtvCategory.Items("dtvtxtName").Text = intLT.getMessage("lblNewCategory")
            CType(Me.dtvCategory.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
            CType(Me.dtvCategory.Items("dtvtxtName"), ItemTextBox).SelectionLength = Me.dtvCategory.Items("dtvtxtName").Text.Length

        Else
            Me.lblCategoryCaption.Text = intLT.getMessage("lblCategoryCaption_Edit")

            ' Columns are read by position: 1 is the name, 2 the description and 3 the card.
            ' Column 0 is not used here.
            drwSet = clsSafe.CategoryLoad(RecordID)

            With Me.dtvCategory
                .Items("dtvtxtName").Text = drwSet(1)
                .Items("dtvtxtDescription").Text = drwSet(2)
                .Items("dtvlnkCard").Text = drwSet(3)

            End With
            ' Kept so that Closing can tell whether the user picked a different card.
            strCardPrevious = drwSet(3)
        End If
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        Select Case e.Button.ImageIndex
#Region " VERLASSEN "
            ' Setting DialogResult closes the modal form. Closing then skips all checks for
            ' Cancel.
            Case TBARITEM.CANCEL 'Verlassen
                Me.DialogResult = DialogResult.Cancel

#End Region
#Region " OK "
            Case TBARITEM.OK 'OK
                ' OK closes the form through the Closing handler, which checks the input and
                ' saves.
                Me.DialogResult = DialogResult.OK
#End Region

#Region " HILFE "
            Case TBARITEM.HELP 'Hilfe
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)

                ' When SAFE is True, the help toolbar gets the lock button and one more help key,
                ' "Help_cmdLock": seven keys instead of six.
                If clsSafe.SAFE = True Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKADDHELPLOCK, "lblHelpCaption", New String() {"Help_Category1", _
                                                      "Help_Category2", _
                                                      "Help_Category3", _
                                                      "Help_cmdCancel", _
                                                      "Help_cmdOK", _
                                                      "Help_cmdHelp", _
                                                      "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKADDHELP, "lblHelpCaption", New String() {"Help_Category1", _
                                                     "Help_Category2", _
                                                     "Help_Category3", _
                                                     "Help_cmdCancel", _
                                                     "Help_cmdOK", _
                                                     "Help_cmdHelp"}, False, False)

                End If
                ' Clears the pushed state of the toolbar button at index 2 once help has been
                ' shown.
                Me.tbarMain.Buttons(2).Pushed = False
#End Region


#Region " LOCK "
            Case TBARITEM.LOCK 'Lock
                Lock()
#End Region

        End Select

    End Sub

#End Region

#Region " Focus Procedures "

    Private Sub dtvCategory_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemGotFocus

        ' The input panel is switched on whenever a field gets focus and off when it loses focus.
        ' The checks avoid setting a value it already has.
        If Not Me.sipMain.Enabled Then
            Me.sipMain.Enabled = True
        End If

    End Sub

    Private Sub dtvCategory_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemLostFocus

        If Me.sipMain.Enabled Then
            Me.sipMain.Enabled = False
        End If

    End Sub

#End Region

#Region " Value Changed "

    Private Sub dtvCategory_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemChanged

        'erster Buchstabe wird zum Großbuchstaben
        If TypeOf e.item Is Resco.Controls.ItemTextBox Then
            ' Only a text of exactly one character is uppercased. For example, typing "a" into an
            ' empty box gives "A", and "ab" is left as it is, so only the first letter typed is
            ' changed.
            If e.item.Text.Length = 1 Then
                e.item.text = e.item.text.ToUpper
            End If

        End If

        Select Case e.Name

        End Select

    End Sub

#End Region

#Region " Clicks "

    Private Sub dtvCategory_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvCategory.ItemClick

        Select Case e.Name
            Case "dtvlnkCard"
                Cursor.Current = Cursors.WaitCursor

                If clsSafe.SAFE = True Then
                    ' The choice dialog gets the same lock-aware toolbar as the help screen.
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Card, True)
                Else
                    frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, True)

                End If

                ' The card is replaced only when the dialog returns Yes. Any other result leaves
                ' the current card unchanged.
                If frmChoice.ShowDialog() = DialogResult.Yes Then
                    dtvCategory.Items("dtvlnkCard").Text = frmChoice.strID
                End If
                frmChoice.Dispose()

        End Select

    End Sub

#End Region

#Region " Closing "

    Private Sub frm_Category_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' While the screen is locked, every close is refused with a sound, whatever the
        ' DialogResult.
        If clsSafe.LOCKED = True Then
            modMain.SoundHint(modMain.SOUNDTYPE.DISABLED)
            e.Cancel = True
            Exit Sub
        End If

        ' From here on, every failed check or save sets e.Cancel, which keeps the form open with
        ' focus on the name.
        If Me.DialogResult <> DialogResult.Cancel Then
            'Sicherheitsanweisungen

            If dtvCategory.Items("dtvtxtName").Text = "" Then
                MessageBox.Show(intLT.getMessage("msgInf_NoCategoryName"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                e.Cancel = True
                dtvCategory.items("dtvtxtName").SetFocus()
                Exit Sub
            End If

            ' An empty card is allowed only if the user confirms with OK. The localized "standard"
            ' label is then saved as the card text.
            If dtvCategory.Items("dtvlnkCard").Text = "" Then
                If MessageBox.Show(intLT.getMessage("msgInf_NoCardSelected"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                    e.Cancel = True
                    dtvCategory.Items("dtvtxtName").SetFocus()
                    Exit Sub
                Else
                    dtvCategory.Items("dtvlnkCard").Text = intLT.getMessage("lblStandard")
                End If
            End If

            ' The wait cursor stays on through the save. It is reset at the end of the handler and
            ' on the edit branch's early exits.
            Cursor.Current = Cursors.WaitCursor
            'Kreierung der neuen Kategorie

            If bEdit = False Then
                'neue Kategorie
                If clsSafe.CategoryAdd(dtvCategory.Items("dtvtxtName").Text, dtvCategory.Items("dtvtxtDescription").Text, dtvCategory.Items("dtvlnkCard").Text) = False Then

                    ' When adding fails, the form stays open so the user can retry without losing
                    ' what they typed.
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True

                    dtvCategory.Items("dtvtxtName").SetFocus()

                End If
            Else
                'Kategorie wird bearbeitet
                'immer testen, ob das Store-Card geändert wurde
                If Me.dtvCategory.Items("dtvlnkCard").Text <> strCardPrevious Then
                    ' Yes moves through ItemChangeCard, passing the category ID and the new card
                    ' text. No skips ItemChangeCard and goes straight on to CategoryEdit. Cancel
                    ' keeps the form open.
                    Select Case MessageBox.Show(intLT.getMessage("MsgQ_ChangeCards"), intLT.getMessage("MsgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Case DialogResult.Yes
                            'versuch den Cards zuzweisen
                            If clsSafe.ItemChangeCard(intEditID, dtvCategory.Items("dtvlnkCard").Text) = False Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                ' If ItemChangeCard fails, the handler exits before CategoryEdit,
                                ' so the category record is not updated.
                                e.Cancel = True
                                Exit Sub
                            End If
                        Case DialogResult.No
                            'alte Card wird beibehalten
                        Case DialogResult.Cancel
                            Cursor.Current = Cursors.Default
                            e.Cancel = True
                            Exit Sub
                    End Select
                End If


                ' Runs when the card is unchanged, after a Yes that succeeded, or after No. In
                ' each case the current name, description and card text are written.
                If clsSafe.CategoryEdit(intEditID, dtvCategory.Items("dtvtxtName").Text, dtvCategory.Items("dtvtxtDescription").Text, dtvCategory.Items("dtvlnkCard").Text) = False Then
                    'Fehler beim updaten
                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    e.Cancel = True

                    dtvCategory.Items("dtvtxtName").SetFocus()

                End If

            End If
            ' Restores the cursor after both the add and edit paths, including a failed save that
            ' did not exit early.
            Cursor.Current = Cursors.Default


        End If

    End Sub

#End Region

End Class
