' Drives the file-mode list and its dialogs as a user would. Handlers for frm_File, frm_Signature
' and message boxes are registered through TestEnv.OnDialog, Answer and AnswerKeep before the
' action that opens those dialogs, in the order the dialogs appear. Taps on list rows and
' DetailView links, and the pointer strokes on the sketch, are sent by reflection into the
' controls' non-public event methods. The safe's own API (FileList, FileLoad, FileCount,
' FileCheckOut, FileCheckIn) then confirms what the forms stored. Each test starts its own program
' folder and stops it in Finally.
Imports System.IO
Imports System.Reflection
Imports myCodes

''' <summary>
''' Files in the safe through the file list (frm_Choice file mode) and frm_File: a file added,
''' checked out, checked in and restored; a sketch note (frm_Signature) and a voice note; the trial
''' limit of files.
''' </summary>
<Collection("modMain")>
Public Class FileTests

    ''' <summary>A tap on cell x of the row (24 pixels high) of the file list.</summary>
    Private Shared Sub ClickRow(ByVal frmList As frm_Choice, ByVal iRow As Integer, ByVal iX As Integer)
        ' Row r spans y = r*24 to r*24+23, so r*24+12 hits its middle (row 0 gives y 12). The x
        ' value picks the column: the tests use 187 to check out, check in or show a note, and 219
        ' to remove.
        Dim meaTap As New MouseEventArgs(MouseButtons.Left, 1, iX, iRow * 24 + 12, 0)
        ' OnMouseUp is protected on Control, so it is looked up on GetType(Control) and invoked on
        ' the list control. The tests rely on a single mouse-up to make the list act.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmList.ladvChoice, New Object() {meaTap})
    End Sub

    ''' <summary>A tap on a link item of a DetailView.</summary>
    Private Shared Sub Tap(ByVal itmLink As Object)
        ' The parameter is Object, so NotifyClick is looked up on the item's runtime type. If that
        ' type has no such non-public instance method, GetMethod returns Nothing and Invoke fails.
        itmLink.GetType.GetMethod("NotifyClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(itmLink, Nothing)
    End Sub

    ''' <summary>A pointer event on a control (OnMouseDown, OnMouseMove, OnMouseUp).</summary>
    Private Shared Sub Pointer(ByVal ctl As Control, ByVal strEvent As String, ByVal iX As Integer, ByVal iY As Integer)
        ' strEvent must name a protected Control method exactly. Otherwise GetMethod returns
        ' Nothing and the call throws.
        GetType(Control).GetMethod(strEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, iX, iY, 0)})
    End Sub

    ''' <summary>Shows the file list of the open safe and hands it to the action.</summary>
    Private Shared Sub OnFileList(ByVal actList As Action(Of frm_Choice))
        ' The handler runs the test's action on the shown list and then presses Back, so
        ' ShowDialog below returns. It is registered first so that it is waiting when the form
        ' appears.
        TestEnv.OnDialog(Sub(frm)
                             actList(DirectCast(frm, frm_Choice))
                             TestEnv.ClickToolBar(frm, TBARITEM.BACK)
                         End Sub)
        Dim frmList As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.File, True)
        frmList.ShowDialog()
        frmList.Dispose()
    End Sub

    ''' <summary>Answers the next message box with that button and keeps its text.</summary>
    Private Shared Function AnswerKeep(ByVal strButton As String) As String()
        ' The array is returned before the message box appears and is shared with the handler, so
        ' saText(0) is filled only once the box has been answered.
        Dim saText(0) As String
        TestEnv.OnDialog(Sub(msg)
                             saText(0) = TestEnv.DialogText(msg)
                             TestEnv.ClickButton(msg, strButton)
                         End Sub)
        Return saText
    End Function

    <Fact>
    Public Sub File_AddedCheckedOutCheckedInAndRestored()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t5files", "")
            ' The file dialog gives the path in the system's own form.
            Dim strFile As String = strDir.Replace("\", "/") & "/t5report.bin"
            ' The bytes 250 and 0 make the content non-text, so the round trip is checked byte for
            ' byte.
            Dim baFirst() As Byte = {1, 2, 3, 250, 0, 7}
            Dim baChanged() As Byte = {9, 8, 7}
            File.WriteAllBytes(strFile, baFirst)

            OnFileList(Sub(frmList)
                           ' Add, deleting the original.
                           TestEnv.OnDialog(Sub(frm)
                                                ' Setting both the dialog's FileName and the action
                                                ' link's text supplies the path without showing a
                                                ' file dialog. The queued Yes answers the question
                                                ' asked on OK.
                                                Dim frmFile As frm_File = DirectCast(frm, frm_File)
                                                frmFile.dlgFile.FileName = strFile
                                                frmFile.dtvFile.Items("dtvlnkAction").Text = strFile
                                                TestEnv.Answer("Yes")
                                                TestEnv.ClickToolBar(frmFile, TBARITEM.OK)
                                            End Sub)
                           TestEnv.ClickToolBar(frmList, TBARITEM.ADD)
                           ' The original is gone, which shows that the Yes answer deleted it.
                           Assert.False(File.Exists(strFile))
                           Assert.Equal(1, frmList.ladvChoice.DataRows.Count)

                           ' Check out to the folder it came from: the same bytes, opened on Yes.
                           Dim fnOpened As Func(Of String) = TestEnv.FakeXdgOpen(strDir)
                           Dim saOut() As String = AnswerKeep("Yes")
                           ClickRow(frmList, 0, 187)
                           ' The expected text is the language message with the file path put in
                           ' its placeholder.
                           Assert.Equal(String.Format(modMain.intLT.getMessage("msgInf_FileCheckedOut"), strFile), saOut(0))
                           Assert.Equal(baFirst, File.ReadAllBytes(strFile))
                           Assert.Equal(strFile, fnOpened())

                           ' Check in a changed file: the safe takes it and the copy goes.
                           File.WriteAllBytes(strFile, baChanged)
                           ' A second tap on the same checked-out row checks the file in. No
                           ' dialog is queued for this, and the copy on disk is removed.
                           ClickRow(frmList, 0, 187)
                           Assert.False(File.Exists(strFile))
                           ' Column 0 of the list row holds the file ID, which FileLoad takes.
                           Assert.Equal(baChanged, CType(modMain.clsSafe.FileLoad(CInt(frmList.ladvChoice.DataRows(0).Item(0))).Item("FileData"), Byte()))

                           ' Checked out again, then removed with restore, replacing the copy on disk:
                           ' the safe's file is written back.
                           AnswerKeep("No")
                           ClickRow(frmList, 0, 187)
                           File.Delete(strFile)
                           ' The copy now holds baFirst. The restore must write the stored
                           ' baChanged over it, which is checked after the list closes.
                           File.WriteAllBytes(strFile, baFirst)
                           ' Two Yes answers are queued for the two questions that the removal tap
                           ' at x 219 asks.
                           TestEnv.Answer("Yes")
                           TestEnv.Answer("Yes")
                           ClickRow(frmList, 0, 219)
                           Assert.Equal(0, frmList.ladvChoice.DataRows.Count)
                       End Sub)
            Assert.Equal(baChanged, File.ReadAllBytes(strFile))
            ' FileCount 0 shows the file left the safe as well as the list.
            Assert.Equal(0, modMain.clsSafe.FileCount)

            ' A check-in whose copy on disk is gone is refused.
            Assert.True(modMain.clsSafe.FileAddFile("t5copy", "", strFile, True))
            Dim iID As Integer = CInt(modMain.clsSafe.FileList().Rows(0)("ID"))
            Assert.True(modMain.clsSafe.FileCheckOut(iID))
            File.Delete(strFile)
            ' With the checked-out copy deleted, FileCheckIn returns False.
            Assert.False(modMain.clsSafe.FileCheckIn(iID))
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub SketchNote_DrawnStoredAndShownAgain()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t5sketch", "")
            ' It starts at 255, the brightest red value, so any dark pixel found lowers it.
            Dim iDarkest As Integer = 255
            OnFileList(Sub(frmList)
                           TestEnv.OnDialog(Sub(frm)
                                                Dim frmFile As frm_File = DirectCast(frm, frm_File)
                                                ' Type index 1 makes the file a note, and the list
                                                ' later shows FILETYPE.NOTE in column 5.
                                                CType(frmFile.dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = 1
                                                TestEnv.OnDialog(Sub(frmSig)
                                                                     Dim pbx As PictureBox = DirectCast(frmSig, frm_Signature).pbxSignature
                                                                     ' The stroke runs horizontally from (10,50) to
                                                                     ' (100,50), so it crosses x 50 at y 50.
                                                                     Pointer(pbx, "OnMouseDown", 10, 50)
                                                                     Pointer(pbx, "OnMouseMove", 100, 50)
                                                                     Pointer(pbx, "OnMouseUp", 100, 50)
                                                                     TestEnv.ClickToolBar(frmSig, TBARITEM.OK)
                                                                 End Sub)
                                                ' Tapping the action link opens frm_Signature, whose
                                                ' handler was queued just above.
                                                Tap(frmFile.dtvFile.Items("dtvlnkAction"))
                                                TestEnv.ClickToolBar(frmFile, TBARITEM.OK)
                                            End Sub)
                           TestEnv.ClickToolBar(frmList, TBARITEM.ADD)
                           Assert.Equal(CInt(cls_SafeDB.FILETYPE.NOTE), CInt(frmList.ladvChoice.DataRows(0).Item(5)))

                           ' Shown again from the list.
                           TestEnv.OnDialog(Sub(frmSig)
                                                ' Rows 47 to 53 bracket the stroke's y of 50. A red
                                                ' value below 128 at x 50 means the stored sketch
                                                ' came back with the line.
                                                For iY As Integer = 47 To 53
                                                    iDarkest = Math.Min(iDarkest, CType(DirectCast(frmSig, frm_Signature).pbxSignature.Image, Bitmap).GetPixel(50, iY).R)
                                                Next
                                                TestEnv.ClickToolBar(frmSig, TBARITEM.BACK)
                                            End Sub)
                           ' A tap at x 187 on a note row shows it in frm_Signature, answered by
                           ' the handler above.
                           ClickRow(frmList, 0, 187)
                       End Sub)
            Assert.True(iDarkest < 128)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub VoiceNote_RecordedIntoSafe_ThenTrialLimitRefusesAnother()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t5voice", "")
            Dim saLimit() As String = Nothing
            OnFileList(Sub(frmList)
                           TestEnv.OnDialog(Sub(frm)
                                                Dim frmFile As frm_File = DirectCast(frm, frm_File)
                                                ' Type index 2 is the voice note. The two taps 300
                                                ' ms apart produce the recording that is checked at
                                                ' the end.
                                                CType(frmFile.dtvFile.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = 2
                                                Tap(frmFile.dtvFile.Items("dtvlnkAction"))
                                                Threading.Thread.Sleep(300)
                                                Tap(frmFile.dtvFile.Items("dtvlnkAction"))
                                                TestEnv.ClickToolBar(frmFile, TBARITEM.OK)
                                            End Sub)
                           TestEnv.ClickToolBar(frmList, TBARITEM.ADD)

                           ' Unregistered: one file only.
                           saLimit = AnswerKeep("OK")
                           TestEnv.ClickToolBar(frmList, TBARITEM.ADD)
                       End Sub)
            Assert.Equal(modMain.intLT.getMessage("msgInf_NotRegistered"), saLimit(0))
            Dim dtFiles As DataTable = modMain.clsSafe.FileList()
            Assert.Equal(1, dtFiles.Rows.Count)
            Assert.Equal(CInt(cls_SafeDB.FILETYPE.WAVE), CInt(dtFiles.Rows(0)("Type")))
            Dim baWave() As Byte = CType(modMain.clsSafe.FileLoad(CInt(dtFiles.Rows(0)("ID"))).Item("FileData"), Byte())
            ' A WAVE file starts with "RIFF" and its basic header is 44 bytes, so a longer array
            ' means sound data was stored.
            Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(baWave, 0, 4))
            Assert.True(baWave.Length > 44)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
