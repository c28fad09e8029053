' Drives the settings form through the modMain globals that TestEnv.StartProgram sets up, and
' answers each modal window with TestEnv.OnDialog actions. The form opens modally and blocks the
' test, so every action is queued before the call that opens it. An action also queues the actions
' for the windows its own clicks will open. One test enters mismatched and then matching
' passwords, then checks the idle timer and a freshly loaded settings database; the other saves
' safe mode first and walks the password step through empty, wrong and right entries.
Imports System.Reflection
Imports myCodes

''' <summary>
''' The settings screen from the login screen's Program menu: it stores the settings (the idle time
''' at once), and in safe mode asks the settings password before it shows them.
''' </summary>
<Collection("modMain")>
Public Class SettingsTests

    ''' <summary>Opens the settings from the login screen's menu (Program, first row).</summary>
    Private Shared Sub OpenSettings()
        modMain.frmLogIn.mitProgram.PerformClick()
        ' A left single click at x 60, y 15 in the menu control's coordinates, the point where the
        ' summary's first row is tapped.
        Dim meaTap As New MouseEventArgs(MouseButtons.Left, 1, 60, 15, 0)
        ' OnMouseUp is protected, so it is reached by reflection, and Invoke dispatches to the
        ' menu control's own override; the asserts after OpenSettings rely on the settings form
        ' having closed by the time this returns.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(modMain.frmLogIn.advL_MenuSys, New Object() {meaTap})
    End Sub

    Private Shared Function WrongCount() As Integer
        ' Reads modMain's private shared iLockCount by reflection, so if that field is renamed,
        ' GetField returns Nothing and this call fails.
        Return CInt(GetType(modMain).GetField("iLockCount", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
    End Function

    <Fact>
    Public Sub Settings_OK_StoresTheSettings_RefusesUnequalPasswords()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            modMain.frmLogIn.Show()
            Application.DoEvents()
            Dim strMessage As String = Nothing
            TestEnv.OnDialog(Sub(frm)
                                 Dim frmSet As frm_Settings = DirectCast(frm, frm_Settings)
                                 DirectCast(frmSet.dtvSettings.Items("dtvchkSafeMode"), Resco.Controls.ItemCheckBox).Checked = True
                                 frmSet.dtvSettings.Items("dtvtxtPass").Text = "sp"
                                 ' The repeat differs from the password, so the first OK must
                                 ' raise msgErr_PasswordsNotIdentical.
                                 frmSet.dtvSettings.Items("dtvtxtPassRep").Text = "sx"
                                 ' Index 0 is the choice that the asserts below expect as 300
                                 ' seconds, both in the running timer and in IDLESECS.
                                 DirectCast(frmSet.dtvSettings.Items("dtvcbxIdleTime"), Resco.Controls.ItemComboBox).SelectedIndex = 0
                                 DirectCast(frmSet.dtvSettings.Items("dtvchkEnableSound"), Resco.Controls.ItemCheckBox).Checked = False
                                 ' Index 3 comes back from the database as FONTSIZE 1.
                                 DirectCast(frmSet.dtvSettings.Items("dtvcbxFontsize"), Resco.Controls.ItemComboBox).SelectedIndex = 3
                                 ' Queued before the OK at the end of this action, since the
                                 ' message box opens while that click runs.
                                 TestEnv.OnDialog(Sub(msg)
                                                      strMessage = TestEnv.DialogText(msg)
                                                      TestEnv.ClickButton(msg, "OK")
                                                      ' Once the box closes, the settings form is the top
                                                      ' modal window again and differs from the last
                                                      ' handled window (the box), so DialogTick hands it
                                                      ' to this action.
                                                      TestEnv.OnDialog(Sub(f)
                                                                           frmSet.dtvSettings.Items("dtvtxtPassRep").Text = "sp"
                                                                           TestEnv.ClickToolBar(f, TBARITEM.OK)
                                                                       End Sub)
                                                  End Sub)
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            OpenSettings()

            Assert.Equal(modMain.intLT.getMessage("msgErr_PasswordsNotIdentical"), strMessage)
            Assert.Equal(300, modMain.clsIdleTimer.INTERVAL)
            ' The next start reads them from the settings database.
            Dim clsSDB As New cls_SettingsDB(modMain.strConfigPath)
            Assert.True(clsSDB.LoadSettings())
            Assert.True(clsSDB.SAFEMODE)
            Assert.Equal("sp", clsSDB.PASSWORD)
            Assert.Equal(300, clsSDB.IDLESECS)
            Assert.False(clsSDB.SOUND)
            Assert.Equal(1, clsSDB.FONTSIZE)
            Assert.Equal("\My Documents", clsSDB.DEFAULTSTORAGE)
            ' Disposed here so that the file is released before StopProgram deletes the folder.
            clsSDB.Dispose()
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub SafeMode_AsksTheSettingsPasswordFirst()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            modMain.clsSettings.SAFEMODE = True
            modMain.clsSettings.PASSWORD = "sp"
            Assert.True(modMain.clsSettings.SaveSettings())
            modMain.LockCount(True)
            Dim frmSettings As New frm_Settings(TBARTYPE.CANCELOKHELP)
            Dim saMessages(1) As String
            Dim boolAsked, boolShown As Boolean
            Dim iCountWrong As Integer
            TestEnv.OnDialog(Sub(frm)
                                 ' The first window seen is the settings form itself, and it must
                                 ' show only the password view.
                                 boolAsked = frmSettings.dtvSafeMode.Visible AndAlso Not frmSettings.dtvSettings.Visible
                                 TestEnv.OnDialog(Sub(msgEmpty)
                                                      saMessages(0) = TestEnv.DialogText(msgEmpty)
                                                      TestEnv.ClickButton(msgEmpty, "OK")
                                                      ' Both actions are queued now, in the order their
                                                      ' windows appear: the settings form for the bad
                                                      ' password, then the box that its OK raises.
                                                      TestEnv.OnDialog(Sub(f)
                                                                           frmSettings.dtvSafeMode.Items("dtvtxtPass").Text = "bad"
                                                                           TestEnv.ClickToolBar(f, TBARITEM.OK)
                                                                       End Sub)
                                                      TestEnv.OnDialog(Sub(msgWrong)
                                                                           saMessages(1) = TestEnv.DialogText(msgWrong)
                                                                           ' Read while the wrong-password box is still open,
                                                                           ' so the count includes the one bad attempt.
                                                                           iCountWrong = WrongCount()
                                                                           TestEnv.ClickButton(msgWrong, "OK")
                                                                           TestEnv.OnDialog(Sub(f)
                                                                                                frmSettings.dtvSafeMode.Items("dtvtxtPass").Text = "sp"
                                                                                                TestEnv.ClickToolBar(f, TBARITEM.OK)
                                                                                                ' BeginInvoke defers the check until the OK click
                                                                                                ' has been handled, so the switch of views has taken
                                                                                                ' effect.
                                                                                                f.BeginInvoke(Sub()
                                                                                                                  boolShown = frmSettings.Visible AndAlso frmSettings.dtvSettings.Visible AndAlso Not frmSettings.dtvSafeMode.Visible
                                                                                                                  ' Cancel closes the form and lets ShowDialog below
                                                                                                                  ' return.
                                                                                                                  TestEnv.ClickToolBar(f, TBARITEM.CANCEL)
                                                                                                              End Sub)
                                                                                            End Sub)
                                                                       End Sub)
                                                  End Sub)
                                 ' The password field is still empty here, which gives
                                 ' msgInf_PasswordNotSupplied.
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            frmSettings.ShowDialog()
            frmSettings.Dispose()

            Assert.True(boolAsked)
            Assert.Equal(modMain.intLT.getMessage("msgInf_PasswordNotSupplied"), saMessages(0))
            Assert.Equal(modMain.intLT.getMessage("msgErr_WrongPassword"), saMessages(1))
            Assert.Equal(1, iCountWrong)
            Assert.True(boolShown)
            ' The right password brings the counter back to 0.
            Assert.Equal(0, WrongCount())
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
