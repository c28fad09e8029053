' Drives the program's safe screens the way a user would, then checks what ended up on disk, in
' the settings store and on the login screen. Each test starts the program with
' TestEnv.StartProgram and stops it in its Finally block. Every dialog is answered by a handler
' set up through TestEnv.OnDialog before the call that shows that dialog, so the handler runs
' while the click or ShowDialog is still waiting. The tests share the globals in modMain
' (frmLogIn, clsSafe, clsSettings), which is why the class sits in the xUnit collection "modMain":
' tests in one collection do not run in parallel.
Imports System.IO
Imports System.Reflection
Imports myCodes

''' <summary>
''' Safes through the screens: create (frm_DB from the login screen), edit and delete them and
''' choose the active one (frm_Choice database mode), register an existing file (refused
''' to an unregistered program) and change the password or encryption of the open safe (frm_Password).
''' Safes that frm_DB makes go to the shared "\My Documents\myCodes" folder under a name starting
''' with t1, and are deleted afterwards.
''' </summary>
<Collection("modMain")>
Public Class SafeScreenTests

    ''' <summary>
    ''' Safes that frm_DB creates land here rather than in the directory from StartProgram, so tests
    ''' that use frm_DB build the expected path from this constant and delete the file themselves.
    ''' </summary>
    Private Const strDataFolder As String = "\My Documents" & modMain.strFolderData

    ''' <summary>A name of its own for a safe in the shared folder.</summary>
    Private Shared Function NewName() As String
        ' The "N" format gives 32 hex digits without hyphens, and the first 10 are kept, e.g. "t1"
        ' & "3f2a9c0b1d", a 12-character name, so runs do not collide with files left in the
        ' shared folder.
        Return "t1" & Guid.NewGuid.ToString("N").Substring(0, 10)
    End Function

    ''' <summary>
    ''' Missing files are skipped, so the Finally cleanup works whether or not the test got far
    ''' enough to create the file.
    ''' </summary>
    Private Shared Sub DeleteFiles(ByVal ParamArray saFiles() As String)
        For Each strFile As String In saFiles
            If File.Exists(strFile) Then File.Delete(strFile)
        Next
    End Sub

    ''' <summary>A tap on cell x of the row (24 pixels high) of an AdvancedList.</summary>
    Private Shared Sub ClickRow(ByVal ctlList As Control, ByVal iRow As Integer, ByVal iX As Integer)
        ' The y value iRow * 24 + 12 hits the vertical middle of the row, e.g. row 2 gives y = 60.
        ' The x value picks the cell: in these tests, 100 chooses a safe, 203 opens it for editing
        ' and 219 deletes it.
        Dim meaTap As New MouseEventArgs(MouseButtons.Left, 1, iX, iRow * 24 + 12, 0)
        ' OnMouseUp is protected on Control, so it is called through reflection on the list
        ' itself, with no real pointer input.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctlList, New Object() {meaTap})
    End Sub

    ''' <summary>Shows the login screen and opens the safe list (Choose safe) with the action.</summary>
    Private Shared Sub OnSafeList(ByVal actList As Action(Of frm_Choice))
        modMain.frmLogIn.Show()
        ' Lets the login screen finish showing before its button is clicked.
        Application.DoEvents()
        ' The handler is registered before the click because the click opens frm_Choice. The
        ' action then runs while the list is on screen.
        TestEnv.OnDialog(Sub(frm) actList(DirectCast(frm, frm_Choice)))
        modMain.frmLogIn.cmdSelectDB.PerformClick()
    End Sub

    ''' <summary>The row of the safe list that shows the safe of that name.</summary>
    Private Shared Function RowOf(ByVal frmList As frm_Choice, ByVal strName As String) As Integer
        ' Column 1 of each data row holds the safe's name. The first match wins, so duplicate
        ' names give the lowest row.
        For iRow As Integer = 0 To frmList.ladvChoice.DataRows.Count - 1
            If CStr(frmList.ladvChoice.DataRows(iRow).Item(1)) = strName Then Return iRow
        Next
        ' Throwing instead of returning -1 makes a missing safe fail here, not as a tap at y =
        ' -12.
        Throw New InvalidOperationException("no row " & strName)
    End Function

    ''' <summary>Answers the next message box with OK and returns its text through the array.</summary>
    Private Shared Function CatchMessage() As String()
        ' A one-element array lets the lambda hand the text back after the box has closed. Call
        ' this before the action that raises the box and read element 0 afterwards; it stays
        ' Nothing if no box appeared.
        Dim saText(0) As String
        TestEnv.OnDialog(Sub(msg)
                             saText(0) = TestEnv.DialogText(msg)
                             TestEnv.ClickButton(msg, "OK")
                         End Sub)
        Return saText
    End Function

    <Fact>
    Public Sub NewEncryptedSafe_LoginRefusesAnotherPasswordAndTakesTheRightOne()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strName As String = NewName()
        ' The encrypted extension is expected because the handler ticks dtvchkSafe.
        Dim strFile As String = strDataFolder & "\" & strName & "." & modMain.strExtensionDatabaseSafe
        Try
            modMain.frmLogIn.Show()
            Application.DoEvents()
            TestEnv.OnDialog(Sub(frm)
                                 Dim frmDB As frm_DB = DirectCast(frm, frm_DB)
                                 frmDB.dtvDB.Items("dtvtxtName").Text = strName
                                 CType(frmDB.dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).Checked = True
                                 frmDB.dtvDB.Items("dtvtxtPassword").Text = "right"
                                 frmDB.dtvDB.Items("dtvtxtPasswordRep").Text = "right"
                                 TestEnv.ClickToolBar(frmDB, TBARITEM.OK)
                             End Sub)
            ' cmdAddDB opens frm_DB. The handler fills in the name, turns on encryption, enters
            ' matching passwords and confirms with OK.
            modMain.frmLogIn.cmdAddDB.PerformClick()
            Assert.True(File.Exists(strFile))
            ' The new safe becomes the active one, and because it is encrypted the login screen
            ' shows its password field.
            Assert.Equal(strName, modMain.frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
            Assert.True(modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)

            modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = "wrong"
            ' Set up before the login click, since a wrong password answers with a message box.
            Dim saMessage() As String = CatchMessage()
            modMain.frmLogIn.cmdLogIn.PerformClick()
            Assert.Equal(modMain.intLT.getMessage("msgErr_WrongPassword"), saMessage(0))

            Dim boolOpened As Boolean = False
            modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = "right"
            ' The right password opens frm_Main. The handler records whether that form came up
            ' with clsSafe.SAFE set, then leaves through EXIT so the login click can return.
            TestEnv.OnDialog(Sub(frm)
                                 boolOpened = TypeOf frm Is frm_Main AndAlso modMain.clsSafe.SAFE
                                 TestEnv.ClickToolBar(frm, TBARITEM.EXIT)
                             End Sub)
            modMain.frmLogIn.cmdLogIn.PerformClick()
            Assert.True(boolOpened)
        Finally
            TestEnv.StopProgram(strDir)
            ' Runs after StopProgram and inside Finally, so the file is removed even when an
            ' assertion failed.
            DeleteFiles(strFile)
        End Try
    End Sub

    <Fact>
    Public Sub NewSafe_RefusesIncompleteInputAndAnExistingFile()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strName As String = NewName()
        Dim strFile As String = strDataFolder & "\" & strName & "." & modMain.strExtensionDatabaseSafe
        Dim lstMessages As New List(Of String)
        Try
            Directory.CreateDirectory(strDataFolder)
            ' An empty file under the name the new safe would get, so the last input case reaches
            ' the "exists" check.
            File.WriteAllText(strFile, "")
            ' The form is built here and shown with ShowDialog so the handler can use the variable
            ' directly.
            Dim frmDB As New frm_DB(TBARTYPE.CANCELOKHELP, 0)
            TestEnv.OnDialog(Sub(frm)
                                 ' Each case is "password|repeat": "|" leaves both empty (not
                                 ' supplied), "a|b" differs (not identical), and "a|a" passes the
                                 ' password checks and meets the existing file.
                                 For Each strCase As String In New String() {"|", "a|b", "a|a"}
                                     frmDB.dtvDB.Items("dtvtxtName").Text = strName
                                     frmDB.dtvDB.Items("dtvtxtPassword").Text = strCase.Split("|"c)(0)
                                     frmDB.dtvDB.Items("dtvtxtPasswordRep").Text = strCase.Split("|"c)(1)
                                     ' Every OK raises exactly one message box, so a fresh handler
                                     ' is registered on each pass.
                                     TestEnv.OnDialog(Sub(msg)
                                                          lstMessages.Add(TestEnv.DialogText(msg))
                                                          TestEnv.ClickButton(msg, "OK")
                                                      End Sub)
                                     TestEnv.ClickToolBar(frmDB, TBARITEM.OK)
                                 Next
                                 ' The form stays open after each refusal, so Cancel is what ends
                                 ' the dialog.
                                 TestEnv.ClickToolBar(frmDB, TBARITEM.CANCEL)
                             End Sub)
            frmDB.ShowDialog()
            Assert.Equal(New String() {modMain.intLT.getMessage("msgInf_PasswordNotSupplied"), _
                                       modMain.intLT.getMessage("msgErr_PasswordsNotIdentical"), _
                                       modMain.intLT.getMessage("msgInf_DatabaseExists")}, lstMessages.ToArray)
            ' None of the refused attempts registered a safe.
            Assert.Equal(0, modMain.clsSettings.SafeGetList().Rows.Count)
            ' The existing file was left untouched at 0 bytes.
            Assert.Equal(0L, New FileInfo(strFile).Length)
        Finally
            TestEnv.StopProgram(strDir)
            DeleteFiles(strFile)
        End Try
    End Sub

    <Fact>
    Public Sub EditSafe_RenamedAndMovedSafeOpensAtItsNewPlace()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strName As String = NewName()
        ' The renamed safe ends up in the shared folder and keeps the unencrypted extension.
        Dim strNewFile As String = strDataFolder & "\" & strName & "." & modMain.strExtensionDatabaseUnSafe
        Try
            ' A safe on a location that is no longer offered moves to the first one offered.
            Dim iID As Integer = TestEnv.OpenNewSafe(strDir, "Old", "")
            ' A category gives the safe content, so the check after the move can show the data
            ' travelled with the file.
            modMain.clsSafe.CategoryAdd("Web", "", "")
            ' The safe is closed and the global cleared before the list screen is used.
            modMain.clsSafe.Dispose()
            modMain.clsSafe = Nothing

            OnSafeList(Sub(frmList)
                           TestEnv.OnDialog(Sub(frm)
                                                Dim frmDB As frm_DB = DirectCast(frm, frm_DB)
                                                Assert.Equal("Old", frmDB.dtvDB.Items("dtvtxtName").Text)
                                                frmDB.dtvDB.Items("dtvtxtName").Text = strName
                                                TestEnv.ClickToolBar(frmDB, TBARITEM.OK)
                                            End Sub)
                           ' The edit handler above is already waiting, because the tap at x = 203
                           ' opens frm_DB for that row.
                           ClickRow(frmList.ladvChoice, RowOf(frmList, "Old"), 203)
                           ' Only one safe is registered, so row 0 must now show the new name.
                           Assert.Equal(strName, CStr(frmList.ladvChoice.DataRows(0).Item(1)))
                           frmList.cmdBack.PerformClick()
                       End Sub)

            Assert.Equal(strName, modMain.frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
            ' The old file is gone from the start directory, so the safe was moved, not copied.
            Assert.False(File.Exists(strDir & "\Old." & modMain.strExtensionDatabaseUnSafe))
            Dim strPath As String = ""
            modMain.clsSettings.SafeGetActive(strPath, False, iID)
            Assert.Equal(strNewFile, strPath)
            ' The safe is unencrypted, so SafeOpen is called with no password.
            modMain.clsSafe = New cls_SafeDB(strPath, iID)
            Assert.True(modMain.clsSafe.SafeOpen())
            Assert.Equal(1, modMain.clsSafe.CategoryList().Rows.Count)

            ' A move onto an existing file is refused and the safe stays where it is.
            Dim strTaken As String = strDir & "\Taken." & modMain.strExtensionDatabaseUnSafe
            ' An empty file placed at the target of the next move.
            File.WriteAllText(strTaken, "")
            ' SafeEdit returns False when the target file exists.
            Assert.False(modMain.clsSettings.SafeEdit(iID, "Taken", strTaken))
            ' After the refusal, the active safe keeps its name and its path.
            Assert.Equal(strName, modMain.clsSettings.SafeGetActive(strPath))
            Assert.Equal(strNewFile, strPath)
        Finally
            TestEnv.StopProgram(strDir)
            DeleteFiles(strNewFile)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteSafeWithItsFile()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            ' One unencrypted and one encrypted safe. The second stays open until it is disposed
            ' below.
            TestEnv.OpenNewSafe(strDir, "Keep", "")
            TestEnv.OpenNewSafe(strDir, "Gone", "pw")
            modMain.clsSafe.Dispose()
            modMain.clsSafe = Nothing

            OnSafeList(Sub(frmList)
                           ' The confirmation answer is prepared before the tap at x = 219 that
                           ' asks it.
                           TestEnv.Answer("Yes")
                           ClickRow(frmList.ladvChoice, RowOf(frmList, "Gone"), 219)
                           Assert.Equal(1, frmList.ladvChoice.DataRows.Count)
                           frmList.cmdBack.PerformClick()
                       End Sub)

            ' The deleted safe's file is removed from disk, while the other safe's file remains.
            Assert.False(File.Exists(strDir & "\Gone." & modMain.strExtensionDatabaseSafe))
            Assert.True(File.Exists(strDir & "\Keep." & modMain.strExtensionDatabaseUnSafe))
            ' The login screen falls back to the remaining safe, which is unencrypted, so no
            ' password field is shown.
            Assert.Equal("Keep", modMain.frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
            Assert.False(modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub ChooseTheActiveSafe_ShownOnTheLoginScreen()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "Home", "pw")
            TestEnv.OpenNewSafe(strDir, "Work", "")
            modMain.clsSafe.Dispose()
            modMain.clsSafe = Nothing

            ' Unlike the other list actions, this one presses no Back, so the tap alone has to end
            ' the list dialog for the login click to return.
            OnSafeList(Sub(frmList) ClickRow(frmList.ladvChoice, RowOf(frmList, "Home"), 100))

            Assert.Equal("Home", modMain.frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
            Assert.True(modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)
            ' Stored: it is still the active one after a new start.
            modMain.clsSettings.Dispose()
            modMain.clsSettings = New cls_SettingsDB(modMain.strConfigPath)
            Assert.Equal("Home", modMain.clsSettings.SafeGetActive())
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub Unregistered_NoThirdSafeAndNoRegisteringOfFiles()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            ' Two safes are registered first, so the next attempt would be a third.
            TestEnv.OpenNewSafe(strDir, "One", "")
            TestEnv.OpenNewSafe(strDir, "Two", "")
            modMain.clsSafe.Dispose()
            modMain.clsSafe = Nothing
            modMain.frmLogIn.Show()
            Application.DoEvents()

            Dim saNew() As String = CatchMessage()
            ' Adding a third safe is refused with the not-registered message.
            modMain.frmLogIn.cmdAddDB.PerformClick()
            Assert.Equal(modMain.intLT.getMessage("msgInf_NotRegistered"), saNew(0))

            Dim saOpen() As String = Nothing
            OnSafeList(Sub(frmList)
                           saOpen = CatchMessage()
                           ' cmdOpen, which registers an existing file, is refused with a
                           ' different message. Back then closes the list.
                           frmList.cmdOpen.PerformClick()
                           frmList.cmdBack.PerformClick()
                       End Sub)
            Assert.Equal(modMain.intLT.getMessage("msgInf_NotRegistered2"), saOpen(0))
            ' Neither refused action added a safe.
            Assert.Equal(2, modMain.clsSettings.SafeGetList().Rows.Count)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub PasswordChange_RefusesAWrongOldPasswordAndTakesEffectAtTheNextLogin()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim iID As Integer = TestEnv.OpenNewSafe(strDir, "Pass", "old")
            Dim strFile As String = modMain.clsSafe.DBPATH
            Dim saWrong() As String = Nothing
            ' The lock variant of the toolbar. The old password is checked before anything
            ' changes.
            Dim frmPassword As New frm_Password(TBARTYPE.CANCELOKHELPLOCK)
            TestEnv.OnDialog(Sub(frm)
                                 frmPassword.dtvPassword.Items("dtvtxtOldPassword").Text = "bad"
                                 frmPassword.dtvPassword.Items("dtvtxtPassword").Text = "new"
                                 frmPassword.dtvPassword.Items("dtvtxtPasswordRep").Text = "new"
                                 ' Armed before the first OK. The form stays open after the
                                 ' refusal, so the second OK, with the right old password, runs in
                                 ' the same dialog.
                                 saWrong = CatchMessage()
                                 TestEnv.ClickToolBar(frmPassword, TBARITEM.OK)
                                 frmPassword.dtvPassword.Items("dtvtxtOldPassword").Text = "old"
                                 TestEnv.ClickToolBar(frmPassword, TBARITEM.OK)
                             End Sub)
            frmPassword.ShowDialog()
            Assert.Equal(modMain.intLT.getMessage("msgErr_WrongPassword"), saWrong(0))
            ' A password change leaves bStateChanged False, and the safe stays open.
            Assert.False(frmPassword.bStateChanged)
            Assert.Equal(ConnectionState.Open, modMain.clsSafe.CONNECTIONSTATUS)

            ' Next login.
            modMain.clsSafe.Dispose()
            modMain.clsSafe = New cls_SafeDB(strFile, iID)
            ' After reopening, only the new password is accepted.
            Assert.False(modMain.clsSafe.SafeOpen("old"))
            Assert.True(modMain.clsSafe.SafeOpen("new"))
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub PlainToEncrypted_TakesEffectAtTheNextLogin_AnExistingTargetIsRefusedAndSettingsStayStored()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            ' "Other" gives a second entry to switch the active safe to. "Open" is the safe left
            ' open.
            TestEnv.OpenNewSafe(strDir, "Other", "")
            Dim iID As Integer = TestEnv.OpenNewSafe(strDir, "Open", "")
            Dim strPlain As String = modMain.clsSafe.DBPATH
            ' The path the encrypted copy would take in the start directory.
            Dim strSafe As String = strDir & "\Open." & modMain.strExtensionDatabaseSafe

            ' A file in the way: refused, the safe stays open as it was.
            File.WriteAllText(strSafe, "")
            Dim saRefused() As String = Nothing
            Dim frmPassword As New frm_Password(TBARTYPE.CANCELOKHELP)
            TestEnv.OnDialog(Sub(frm)
                                 CType(frmPassword.dtvPassword.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).Checked = True
                                 frmPassword.dtvPassword.Items("dtvtxtPassword").Text = "pw"
                                 frmPassword.dtvPassword.Items("dtvtxtPasswordRep").Text = "pw"
                                 ' Armed before OK. Cancel then closes the form, which stays open
                                 ' after the refusal.
                                 saRefused = CatchMessage()
                                 TestEnv.ClickToolBar(frmPassword, TBARITEM.OK)
                                 TestEnv.ClickToolBar(frmPassword, TBARITEM.CANCEL)
                             End Sub)
            frmPassword.ShowDialog()
            Assert.Equal(modMain.intLT.getMessage("msgErr_TryAgain"), saRefused(0))
            Assert.False(frmPassword.bStateChanged)
            ' The safe still accepts writes, so the failed change left its connection usable.
            Assert.True(modMain.clsSafe.CategoryAdd("Web", "", ""))

            ' Settings changed afterwards are kept.
            Dim iOther As Integer = CInt(modMain.clsSettings.SafeGetList().Select("Name = 'Other'")(0)("ID"))
            ' The active safe is switched to Other, the settings are reloaded from file to prove
            ' it was stored, and then the active safe is set back to Open so the login checks
            ' below see it.
            Assert.True(modMain.clsSettings.SafeSetActive(iOther))
            modMain.clsSettings.Dispose()
            modMain.clsSettings = New cls_SettingsDB(modMain.strConfigPath)
            Assert.Equal("Other", modMain.clsSettings.SafeGetActive())
            Assert.True(modMain.clsSettings.SafeSetActive(iID))

            ' Without the file in the way the safe becomes encrypted and is closed.
            File.Delete(strSafe)
            ' A new form is needed because the previous one was closed.
            frmPassword = New frm_Password(TBARTYPE.CANCELOKHELP)
            TestEnv.OnDialog(Sub(frm)
                                 CType(frmPassword.dtvPassword.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).Checked = True
                                 frmPassword.dtvPassword.Items("dtvtxtPassword").Text = "pw"
                                 frmPassword.dtvPassword.Items("dtvtxtPasswordRep").Text = "pw"
                                 TestEnv.ClickToolBar(frmPassword, TBARITEM.OK)
                             End Sub)
            frmPassword.ShowDialog()
            ' Encrypting sets bStateChanged, and the plain file is removed.
            Assert.True(frmPassword.bStateChanged)
            Assert.False(File.Exists(strPlain))

            ' Next login: the login screen asks the password of the encrypted safe.
            modMain.clsSafe.Dispose()
            modMain.clsSafe = Nothing
            modMain.frmLogIn.Show()
            ' LoadActiveDB refreshes the login fields from the settings.
            modMain.frmLogIn.LoadActiveDB()
            Assert.Equal("Open", modMain.frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
            Assert.True(modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)
            modMain.clsSafe = New cls_SafeDB(strSafe, iID)
            Assert.True(modMain.clsSafe.SafeOpen("pw"))
            ' The encrypted file opens with "pw" and still holds the category added before the
            ' conversion.
            Assert.Equal(1, modMain.clsSafe.CategoryList().Rows.Count)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
