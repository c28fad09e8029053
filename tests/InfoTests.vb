' Opens the info screen, types a licence key and presses OK, then checks the error message, that
' License.REGISTERED is still False and that the licence label asks for a key.
Imports myCodes

''' <summary>
''' Info and registration: the program stays unregistered and every key is refused.
''' </summary>
<Collection("modMain")>
Public Class InfoTests

    <Fact>
    Public Sub Info_ShowsUnregisteredAndRefusesAKey()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim frmInfo As New frm_Info(TBARTYPE.CANCELOKHELP)
            Dim strMessage As String = Nothing
            TestEnv.OnDialog(Sub(frm)
                                 ' The handler shows the form itself and lets pending messages run
                                 ' before typing into the key field.
                                 frm.Show()
                                 Application.DoEvents()
                                 frmInfo.dtvLicenseKey.Items("dtvtxtLicenseKey").Text = "AAAA-BBBB-CCCC-DDDD"
                                 ' Queued before OK so that it answers the error message. It then
                                 ' queues Cancel for the info screen when it comes back, which
                                 ' lets ShowDialog return.
                                 TestEnv.OnDialog(Sub(msg)
                                                      strMessage = TestEnv.DialogText(msg)
                                                      TestEnv.ClickButton(msg, "OK")
                                                      TestEnv.OnDialog(Sub(f) TestEnv.ClickToolBar(f, TBARITEM.CANCEL))
                                                  End Sub)
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            frmInfo.ShowDialog()
            Assert.Equal(modMain.intLT.getMessage("msgErr_WrongLicense"), strMessage)
            Assert.False(modMain.License.REGISTERED)
            Assert.Equal(modMain.intLT.getMessage("lbl_FillLicense"), frmInfo.lblLicenseInfo.Text)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
