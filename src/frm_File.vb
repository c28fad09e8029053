Imports Resco.Controls
Imports OpenNETCF.Windows.Forms
Imports OpenNETCF.Win32
Imports pocketWorks.dev.Audio
Imports System.IO

''' <summary>
''' Lets the user add a new item to the secure store or edit an existing one, where the item is an
''' attached file, a handwritten note or a voice recording with a name and description. The type
''' combo box drives everything: its index (0 file, 1 note, 2 voice) selects what the action link
''' does when clicked and which store call the Closing handler makes. Note and voice content lives
''' in the shared memory stream stMem, which is filled from the store in edit mode, by the signature
''' form, or by the recorder. The link's Tag set to "1" marks that content already exists. Saving
''' happens only in Closing, which cancels the close on missing data or a failed store call.
''' </summary>
Public Class frm_File

    ''' <summary>
    ''' Toolbar layout handed to FillToolBar when the form loads.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    ''' <summary>
    ''' Created anew on every note click and disposed once its dialog returns, so it is only valid
    ''' inside dtvFile_ItemClick.
    ''' </summary>
    Private frmSignature As frm_Signature
    ''' <summary>
    ''' True when an existing item is opened; it switches LoadData, the default texts in ItemChanged
    ''' and the store calls in Closing between add and edit.
    ''' </summary>
    Private bEdit As Boolean = False
    ''' <summary>
    ''' Store ID of the item being edited; only read when bEdit is True.
    ''' </summary>
    Private iEditID As Integer
    ''' <summary>
    ''' Recorder and player both work on stMem; their stop events are hooked in Load.
    ''' </summary>
    Private recWave As New pocketWorks.dev.Audio.Recorder
    Private plrWave As New pocketWorks.dev.Audio.Player
    ''' <summary>
    ''' Ticks once a second while recording so pgbRecord advances in step with the 60-second
    ''' recording limit.
    ''' </summary>
    Private tmrProgress As New Timer
    ''' <summary>
    ''' Holds the note or voice bytes. LoadData writes the stored data into it, the signature form
    ''' replaces it, the recorder writes into it, and Closing rewinds it to 0 before passing it to
    ''' the store.
    ''' </summary>
    Private stMem As New MemoryStream

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Me.New() runs InitializeComponent first, so the controls exist before the fields are set; ID
    ''' defaults to 0 for new items, where it is never used.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Edit As Boolean, Optional ByVal ID As Integer = 0)
        Me.New()

        Me.ToolBarType = ToolBarType
        bEdit = Edit
        iEditID = ID
    End Sub

    ''' <summary>
    ''' LoadText must run before LoadData, because LoadData selects a combo box index among the
    ''' entries LoadText adds. The recorder and player handlers are attached only after the data is
    ''' loaded.
    ''' </summary>
    Private Sub frm_File_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Show a waitcursor
        Cursor.Current = Cursors.WaitCursor

        ' Register for Lock/Unlock events
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        ' Load text
        LoadText()

        ' Load colors
        LoadColors()

        ' Set the filter
        dlgFile.Filter = strFileFilter

        FillToolBar(tbarMain, ToolBarType)

        ' Load data
        LoadData()

        ' Register for recorder stop event
        AddHandler recWave.DoneRecording, AddressOf RecorderStop_Handler
        ' Register for player stop event
        AddHandler plrWave.DonePlaying, AddressOf PlayerStop_Handler

        ' Reset the waitcursor
        Cursor.Current = Cursors.Default
    End Sub

#Region "Lock/Unlock screen when someone calls us"
    ''' <summary>
    ''' Hides the whole content panel while the store is locked so the item data is not shown;
    ''' UnlockScreen shows it again. Any exception from changing visibility is ignored.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlFile.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            pnlFile.Visible = True
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Functions for setting label text to language"
    Private Sub LoadColors()
        ' Set backcolor
        Me.BackColor = wkBackColor
        pnlCaption.BackColor = wkMenuColor
        pnlFile.BackColor = wkBackColor
        dtvFile.BackColor = wkBackColor

        ' Set progress bar color
        pgbRecord.BackColor = wkBackColor
        ' The bar is drawn as a horizontal gradient from the menu color to the background color,
        ' matching the caption panel.
        pgbRecord.BarColor = wkMenuColor
        pgbRecord.BarGradientColor = wkBackColor
    End Sub

    ''' <summary>
    ''' The order of the three Add calls fixes the indices 0 file, 1 note, 2 voice that LoadData,
    ''' ItemClick and Closing all rely on.
    ''' </summary>
    Private Sub LoadText()
        With intLT
            ' Texts for DetailView
            dtvFile.Items("dtvcbxType").Label = .getMessage("dtvFilecbxType")
            dtvFile.Items("dtvtxtName").Label = .getMessage("dtvFiletxtName")
            dtvFile.Items("dtvtxtDescription").Label = .getMessage("dtvFiletxtDescription")
            ' ComboBox Items
            CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvFilecbxType_File"))
            CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvFilecbxType_Signature"))
            CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvFilecbxType_Voice"))

        End With
    End Sub

    ''' <summary>
    ''' In edit mode, loads the row from the store, fills name and description, and locks the type
    ''' by hiding the combo box. For notes and voice recordings it copies the stored bytes into
    ''' stMem. In new mode it only sets the caption and selects the file type.
    ''' </summary>
    Private Sub LoadData()
        ' Check if we should edit an existing file
        If bEdit Then
            ' Set caption
            lblFileCaption.Text = intLT.getMessage("lblFileCaption_Edit")
            ' Set action link tag to 1 to prevent recording 
            dtvFile.Items("dtvlnkAction").Tag = "1"
            ' Now we can disable the filecombo box
            dtvFile.Items("dtvcbxType").Enabled = False

            ' Load file data from safe
            Dim row As Data.DataRow = clsSafe.FileLoad(iEditID)

            ' Set name and description
            dtvFile.Items("dtvtxtName").Text = row.Item("Name")
            dtvFile.Items("dtvtxtDescription").Text = row.Item("Description")
            ' The stored Type column is used directly as the combo box index, so it must stay
            ' within 0 to 2.
            CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = row.Item("Type")

            ' Remove filetype combobox, because we are in editing mode
            dtvFile.Items("dtvcbxType").Visible = False
            ' Delimiter00 is the spacer under the combo box, so it is hidden together with it to
            ' avoid an empty gap.
            dtvFile.Items("Delimiter00").Visible = False

            ' Handle different filetypes
            Select Case row.Item("Type")
                ' An attached file cannot be replaced while editing, so the link showing its path
                ' is hidden and disabled, along with its spacer.
                Case 0
                    ' Hide and disable action link
                    dtvFile.Items("dtvlnkAction").Text = row.Item("Path")
                    dtvFile.Items("dtvlnkAction").Visible = False
                    dtvFile.Items("Delimiter01").Visible = False
                    dtvFile.Items("dtvlnkAction").Enabled = False

                ' After Write the stream position sits at the end of the data; Closing resets it
                ' to 0 before saving.
                Case 1
                    ' Get file data from safe
                    Dim fiData() As Byte = row.Item("FileData")
                    ' Put the data into the stream
                    stMem.Write(fiData, 0, fiData.Length)

                ' Green marks the link as ready to play, the same color RecorderStop_Handler and
                ' PlayerStop_Handler use.
                Case 2
                    ' Change color of lblAction
                    dtvFile.Items("dtvlnkAction").TextForeColor = Color.Green
                    ' Get file data from safe
                    Dim fiData() As Byte = row.Item("FileData")
                    ' Put the data into the stream
                    stMem.Write(fiData, 0, fiData.Length)
            End Select

            ' Set focus to the textbox
            dtvFile.Items("dtvtxtName").SetFocus()

        Else
            ' Set caption
            lblFileCaption.Text = intLT.getMessage("lblFileCaption_New")
            ' Set selected index of combobox
            CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        End If

    End Sub
#End Region

#Region "ToolBar functions"
    ''' <summary>
    ''' Buttons are identified by their image index, not by their position: 5 cancel, 6 OK, 0 help,
    ''' 2 lock.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex
            ' Setting DialogResult closes the modal form and runs frm_File_Closing, where the data
            ' is checked and saved; Cancel skips all checks there.
            Case TBARITEM.CANCEL
                ' CANCEL
                DialogResult = Windows.Forms.DialogResult.Cancel

            Case TBARITEM.OK
                ' OK
                DialogResult = Windows.Forms.DialogResult.OK

            Case TBARITEM.HELP
                ' HELP
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' When SAFE is set, the help toolbar includes the lock button and the extra
                ' Help_cmdLock text.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, _
                    frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", New String() _
                    {"Help_File1", _
                    "Help_File2", _
                    "Help_File3", _
                    "Help_File4", _
                    "Help_File5", _
                    "Help_File6", _
                    "Help_File7", _
                    "Help_cmdCancel", _
                    "Help_cmdOK", _
                    "Help_cmdHelp", _
                    "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, _
                    frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", New String() _
                    {"Help_File1", _
                    "Help_File2", _
                    "Help_File3", _
                    "Help_File4", _
                    "Help_File5", _
                    "Help_File6", _
                    "Help_File7", _
                    "Help_cmdCancel", _
                    "Help_cmdOK", _
                    "Help_cmdHelp"}, False, False)
                End If
                ' Set back button pushed status
                tbarMain.Buttons(2).Pushed = False

            ' Lock is expected to raise Locked, which LockScreen answers by hiding the panel.
            Case TBARITEM.LOCK
                ' LOCK
                Lock()

        End Select
    End Sub
#End Region

#Region "DetailView functions"
    ''' <summary>
    ''' The soft input panel is enabled only while a DetailView item has focus, and ItemLostFocus
    ''' disables it again.
    ''' </summary>
    Private Sub dtvFile_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemGotFocus
        ' If the input panel is disabled, enable it
        If Not sipMain.Enabled Then sipMain.Enabled = True
    End Sub

    Private Sub dtvFile_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemLostFocus
        ' If the input panel is enabled, disable it
        If sipMain.Enabled Then sipMain.Enabled = False
    End Sub

    ' This method handles changes made to an item
    Private Sub dtvFile_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemChanged
        ' First we check if the name has just one character and make uppercase of it
        If TypeOf e.item Is Resco.Controls.ItemTextBox Then
            ' This applies to both the name and the description boxes: typing "a" into an empty
            ' box turns it into "A".
            If e.item.Text.Length = 1 Then
                e.item.Text = e.item.Text.ToUpper
            End If
        End If

        Select Case e.Name
            ' Hiding the DetailView while several item texts change avoids a repaint after each
            ' change; it is shown again at the end.
            Case "dtvcbxType"
                ' Disable the control so we avoid too many repaints
                dtvFile.Visible = False
                ' Change label and textbox text
                Select Case CType(e.item, Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0
                        ' File
                        dtvFile.Items("dtvlnkAction").Label = intLT.getMessage("dtvFilelnkAction_File")
                        ' When we are in FileMode, set the filename too
                        If Not bEdit Then
                            dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_File_Choose")
                            dtvFile.Items("dtvtxtName").Text = intLT.getMessage("dtvFiletxtName_Text_File")
                            ' Selecting the whole default name lets the user's first keystroke
                            ' replace it.
                            CType(dtvFile.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
                            CType(dtvFile.Items("dtvtxtName"), ItemTextBox).SelectionLength = CType(dtvFile.Items("dtvtxtName"), ItemTextBox).Text.Length
                        End If

                    Case 1
                        ' Note
                        dtvFile.Items("dtvlnkAction").Label = intLT.getMessage("dtvFilelnkAction_Note")
                        If Not bEdit Then
                            ' The default name is the localized prefix plus a timestamp in
                            ' yyMMdd-HHmmss form, so each new note starts with a distinct name.
                            dtvFile.Items("dtvtxtName").Text = intLT.getMessage("dtvFiletxtName_Text_Note") & " - " & Format(DateTime.Now, "yyMMdd-HHmmss")
                            dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Enter")
                            CType(dtvFile.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
                            CType(dtvFile.Items("dtvtxtName"), ItemTextBox).SelectionLength = CType(dtvFile.Items("dtvtxtName"), ItemTextBox).Text.Length
                        Else
                            dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Edit")
                        End If

                    ' Voice uses the same link label as a note. In edit mode the link offers
                    ' playback, because LoadData already set the Tag to "1".
                    Case 2
                        ' Voice Record
                        dtvFile.Items("dtvlnkAction").Label = intLT.getMessage("dtvFilelnkAction_Note")
                        dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Record")
                        If Not bEdit Then
                            dtvFile.Items("dtvtxtName").Text = intLT.getMessage("dtvFiletxtName_Text_Wave") & " - " & Format(DateTime.Now, "yyMMdd-HHmmss")
                            CType(dtvFile.Items("dtvtxtName"), ItemTextBox).SelectionStart = 0
                            CType(dtvFile.Items("dtvtxtName"), ItemTextBox).SelectionLength = CType(dtvFile.Items("dtvtxtName"), ItemTextBox).Text.Length
                        Else
                            dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Play")
                        End If
                End Select
                ' Enable control
                dtvFile.Visible = True
        End Select
    End Sub

    ' This method handles clicks to an item
    Private Sub dtvFile_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvFile.ItemClick
        ' What the action link does depends on the selected type; most branches disable the type
        ' combo box afterwards so content already made cannot be saved under another type.
        Select Case e.Name
            Case "dtvlnkAction"
                ' File type
                Select Case CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex
                    Case 0
                        If dlgFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                            ' Set the file as text
                            dtvFile.Items("dtvlnkAction").Text = dlgFile.FileName
                            ' Split the path and set the filename
                            Dim pathDelimiter As Char = "\"
                            ' The last path segment becomes the default name: "\My
                            ' Documents\a.txt" splits into "", "My Documents" and "a.txt", and
                            ' "a.txt" is used.
                            Dim arrPath As String() = dlgFile.FileName.Split(pathDelimiter, "/"c)
                            dtvFile.Items("dtvtxtName").Text = arrPath(arrPath.Length - 1)
                            ' Disable changing the filetype
                            dtvFile.Items("dtvcbxType").Enabled = False
                        End If

                    Case 1
                        ' Tag "1" means a note already exists (loaded from the store or drawn
                        ' earlier), so the signature form opens in edit mode with the current
                        ' stMem.
                        If dtvFile.Items("dtvlnkAction").Tag = "1" Then
                            ' Edit mode
                            If clsSafe.SAFE Then
                                frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELPLOCK, True, False)
                            Else
                                frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELP, True, False)
                            End If
                            ' Give the stream to the signaturemode
                            frmSignature.stMem = stMem
                        Else
                            ' New mode
                            If clsSafe.SAFE Then
                                frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELPLOCK, False, False)
                            Else
                                frmSignature = New frm_Signature(TBARTYPE.CANCELOKHELP, False, False)
                            End If
                        End If
                        ' On OK the form takes the signature form's stream as stMem. On Cancel
                        ' stMem and the Tag stay unchanged.
                        If frmSignature.ShowDialog = Windows.Forms.DialogResult.OK Then
                            ' Save the stream
                            stMem = frmSignature.stMem

                            ' Set actionlink tag to 1, so we know that a signature was made
                            dtvFile.Items("dtvlnkAction").Tag = "1"
                            ' When pressing OK, we set the item text to "Edit"
                            dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Edit")
                            ' Disable changing the filetype
                            dtvFile.Items("dtvcbxType").Enabled = False
                        End If
                        ' Release the signature form
                        frmSignature.Dispose()

                    ' One link toggles between start and stop. With Tag "1" it plays or stops the
                    ' existing recording; otherwise it starts or stops recording.
                    Case 2
                        ' Disable changing the filetype
                        dtvFile.Items("dtvcbxType").Enabled = False
                        If dtvFile.Items("dtvlnkAction").Tag = "1" Then
                            ' Edit mode
                            If plrWave.Playing Then
                                plrWave.Stop()
                            Else
                                Cursor.Current = Cursors.WaitCursor
                                Application.DoEvents()
                                ' Set the text of the link to "Stop"
                                dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Stop")
                                dtvFile.Items("dtvlnkAction").TextForeColor = Color.Red
                                ' Start playback
                                plrWave.PlayMem(stMem)
                                Cursor.Current = Cursors.Default
                            End If
                        Else
                            ' New mode
                            If Not recWave.Recording Then
                                ' Delimiter01 is made taller so the progress bar, placed at that
                                ' spot, becomes visible below the link.
                                SoundHint(SOUNDTYPE.RECBEGIN)
                                ' Set the text of the link to "Stop"
                                dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Stop")
                                dtvFile.Items("dtvlnkAction").TextForeColor = Color.Red
                                ' Set the LabelHeight to 20, so our ProgressBar is visible
                                dtvFile.Items("Delimiter01").LabelHeight = 20
                                ' Show Progressbar
                                pgbRecord.Visible = True
                                ' A one-second interval with Maximum 60 makes the bar track the 60
                                ' seconds passed to RecordFor.
                                tmrProgress.Interval = 1000
                                AddHandler tmrProgress.Tick, AddressOf Me.Progress_Handler
                                tmrProgress.Enabled = True
                                ' Start the recording for one minute
                                recWave.RecordFor(stMem, 60, SoundFormats.PCM11_08_08)
                            Else
                                ' Stop recording
                                recWave.Stop()
                            End If
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Advances the recording progress bar by one step on every timer tick.
    ''' </summary>
    Private Sub Progress_Handler(ByVal sender As Object, ByVal e As System.EventArgs)
        pgbRecord.Value += 1
    End Sub

    ''' <summary>
    ''' Runs when recording ends, whether stopped by the user or after 60 seconds. It restores the
    ''' link and spacer, stops the timer, and sets the Tag to "1" so later clicks play the recording
    ''' and Closing accepts it.
    ''' </summary>
    Private Sub RecorderStop_Handler()
        SoundHint(SOUNDTYPE.RECEND)
        ' Set the text of the link to "Play"
        dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Play")
        dtvFile.Items("dtvlnkAction").TextForeColor = Color.Green
        ' Set the LabelHeight to 8, so our ProgressBar is invisible
        dtvFile.Items("Delimiter01").LabelHeight = 8
        tmrProgress.Enabled = False
        pgbRecord.Visible = False
        ' Set actionlink tag to 1, so we know that recording was finished 
        dtvFile.Items("dtvlnkAction").Tag = "1"
    End Sub

    ''' <summary>
    ''' Resets the link to its green play state after playback stops.
    ''' </summary>
    Private Sub PlayerStop_Handler(ByVal sender As Object, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        ' Set the text of the link to "Play"
        dtvFile.Items("dtvlnkAction").Text = intLT.getMessage("dtvFilelnkAction_Note_Play")
        dtvFile.Items("dtvlnkAction").TextForeColor = Color.Green
    End Sub

    ''' <summary>
    ''' Saving happens only here. Each check that fails sets e.Cancel, which keeps the form open so
    ''' the user can correct the input or try again.
    ''' </summary>
    Private Sub frm_File_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stop playback
        If plrWave.Playing Then
            plrWave.Stop()
        End If

        ' Stop record
        If recWave.Recording Then
            ' A running recording is stopped and the close is refused, so the user must close
            ' again after the recording has finished.
            recWave.Stop()
            e.Cancel = True
        ElseIf clsSafe.LOCKED Then
            ' SafeDB is locked
            SoundHint(SOUNDTYPE.DISABLED)
            ' While the store is locked, nothing can be saved and the form stays open, even on
            ' Cancel.
            e.Cancel = True
        ElseIf Not DialogResult = Windows.Forms.DialogResult.Cancel Then
            ' Check if we have all data that we need
            If dtvFile.Items("dtvtxtName").Text = "" Then
                ' The name is required for every type; focus moves to it so the user can type one
                ' right away.
                MessageBox.Show(intLT.getMessage("msgInf_NoItemName"), _
                intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                dtvFile.Items("dtvtxtName").SetFocus()
                e.Cancel = True
            Else
                ' Query filetype
                Select Case CType(dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex
                    ' For edits only the name and description are updated, because the file itself
                    ' cannot be changed in edit mode.
                    Case 0
                        ' Decide if we should edit an existing file
                        If bEdit Then
                            Cursor.Current = Cursors.WaitCursor
                            If Not clsSafe.FileEditFile(iEditID, dtvFile.Items("dtvtxtName").Text, dtvFile.Items("dtvtxtDescription").Text) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                               intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                            End If
                        Else
                            ' We should add a new file
                            ' Check if we have all data that we need
                            If dlgFile.FileName = "" Then
                                ' FileName stays empty until a file is chosen in the dialog, so
                                ' this catches a new file item with no attachment.
                                MessageBox.Show(intLT.getMessage("msgInf_NoFileSelected"), _
                                intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                dtvFile.Items("dtvlnkAction").SetFocus()
                                e.Cancel = True
                            Else
                                ' Check if file is larger than half of available RAM
                                Dim fiInfo As New FileInfo(dlgFile.FileName)
                                ' The warning is informational only and saving continues: with 32
                                ' MB of physical memory available, any file larger than 16 MB
                                ' shows the notice.
                                If fiInfo.Length > (Core.GlobalMemoryStatus.AvailablePhysical / 2) Then
                                    MessageBox.Show(intLT.getMessage("msgInf_LargeFile"), _
                                    intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                End If
                                ' Release memory that fiInfo occupies
                                fiInfo = Nothing
                                ' Ask if the original file should be deleted
                                Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteOriginalFile"), _
                                intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                    ' Cancel at the delete question keeps the form open without
                                    ' saving. Yes and No both save, and differ only in the final
                                    ' flag passed to FileAddFile.
                                    Case Windows.Forms.DialogResult.Cancel
                                        e.Cancel = True
                                    ' Yes passes True as the last argument, the answer to the
                                    ' delete-original question.
                                    Case Windows.Forms.DialogResult.Yes
                                        Cursor.Current = Cursors.WaitCursor
                                        If Not clsSafe.FileAddFile(dtvFile.Items("dtvtxtName").Text, dtvFile.Items("dtvtxtDescription").Text, _
                                        dlgFile.FileName, True) Then
                                            Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                                            intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                            e.Cancel = True
                                        End If
                                    ' The link text holds the same path as dlgFile.FileName, since
                                    ' it is set from it when the file is chosen.
                                    Case Windows.Forms.DialogResult.No
                                        Cursor.Current = Cursors.WaitCursor
                                        If Not clsSafe.FileAddFile(dtvFile.Items("dtvtxtName").Text, dtvFile.Items("dtvtxtDescription").Text, _
                                        dtvFile.Items("dtvlnkAction").Text, False) Then
                                            Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                                            intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                            e.Cancel = True
                                        End If
                                End Select
                            End If
                        End If
                    ' Rewinding is needed because both LoadData and the recorder leave the
                    ' position at the end of the data.
                    Case 1
                        ' File is a note
                        ' Reset memory position
                        stMem.Position = 0
                        ' Decide if we should edit an existing file
                        If bEdit Then
                            Cursor.Current = Cursors.WaitCursor
                            If Not clsSafe.FileEditNote(iEditID, dtvFile.Items("dtvtxtName").Text, _
                            dtvFile.Items("dtvtxtDescription").Text, stMem) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                                 intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                            End If
                        Else
                            ' We should add a new file
                            ' Check if we have all data that we need
                            If Not CType(dtvFile.Items("dtvlnkAction").Tag = "1", Boolean) Then
                                ' Without Tag "1", no note has been drawn yet, so there is nothing
                                ' to store.
                                MessageBox.Show(intLT.getMessage("msgInf_NoNoteTaken"), _
                                intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                dtvFile.Items("dtvlnkAction").SetFocus()
                                e.Cancel = True
                            Else
                                Cursor.Current = Cursors.WaitCursor
                                If Not clsSafe.FileAddNote(dtvFile.Items("dtvtxtName").Text, dtvFile.Items("dtvtxtDescription").Text, _
                                cls_SafeDB.FILETYPE.NOTE, stMem) Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                                    intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    e.Cancel = True
                                End If
                            End If
                        End If
                    ' Voice recordings use the same edit call as notes and are told apart only by
                    ' the FILETYPE passed when they are added.
                    Case 2
                        ' File is a voice record
                        ' Reset memory position
                        stMem.Position = 0
                        ' Decide if we should edit an existing file
                        If bEdit Then
                            Cursor.Current = Cursors.WaitCursor
                            If Not clsSafe.FileEditNote(iEditID, dtvFile.Items("dtvtxtName").Text, _
                            dtvFile.Items("dtvtxtDescription").Text, stMem) Then
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                                 intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                e.Cancel = True
                            End If
                        Else
                            ' We should add a new file
                            ' Check if we have all data that we need
                            If Not CType(dtvFile.Items("dtvlnkAction").Tag = "1", Boolean) Then
                                MessageBox.Show(intLT.getMessage("msgInf_NothingRecorded"), _
                                intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                dtvFile.Items("dtvlnkAction").SetFocus()
                                e.Cancel = True
                            Else
                                Cursor.Current = Cursors.WaitCursor
                                If Not clsSafe.FileAddNote(dtvFile.Items("dtvtxtName").Text, dtvFile.Items("dtvtxtDescription").Text, _
                                cls_SafeDB.FILETYPE.WAVE, stMem) Then
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), _
                                    intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    e.Cancel = True
                                End If
                            End If
                        End If
                End Select
            End If
        End If
        ' Restores the normal cursor on every path, including after a failed store call that
        ' already reset it.
        Cursor.Current = Cursors.Default

    End Sub

#End Region

End Class
