' Gives a safe unused room by storing and deleting a large note, closes it as before a login, and
' then drives the maintenance screen three times. The three runs compact the safe, back up the
' settings with the icons to a file, and restore that backup after the settings and an icon were
' changed. RunMaintenance queues a handler that picks the action, lets the caller check or set
' that action's items and presses OK. It then shows the screen modally and requires it to close
' with OK.
Imports System.IO
Imports myCodes

''' <summary>
''' Maintenance from the login screen (frm_Maintenance): compact a safe, back up the settings with
''' the card icons and restore them.
''' </summary>
<Collection("modMain")>
Public Class MaintenanceTests

    ''' <summary>Runs frm_Maintenance with the action, the action's items set by the caller, and OK.</summary>
    Private Shared Sub RunMaintenance(ByVal iAction As Integer, ByVal actItems As Action(Of Resco.Controls.DetailView))
        TestEnv.OnDialog(Sub(frm)
                             Dim dtvItems As Resco.Controls.DetailView = DirectCast(frm, frm_Maintenance).dtvMaintenance
                             CType(dtvItems.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = iAction
                             ' The caller's lambda runs after the action is chosen and can assert
                             ' as well as set: the compact case only checks which safe is
                             ' selected.
                             actItems(dtvItems)
                             TestEnv.ClickToolBar(frm, TBARITEM.OK)
                         End Sub)
        Dim frmRun As New frm_Maintenance(TBARTYPE.CANCELOKHELP)
        Assert.Equal(DialogResult.OK, frmRun.ShowDialog())
        frmRun.Dispose()
    End Sub

    <Fact>
    Public Sub Maintenance_CompactsSafe_BacksUpAndRestoresSettingsWithIcons()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strBackUp As String = "t5backup" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim strFile As String = "\My Documents\" & strBackUp & ".sdf"
        Try
            ' A safe with the room of a deleted note in it, closed as before the login.
            TestEnv.OpenNewSafe(strDir, "t5maint", "")
            ' New Byte(300000) has upper bound 300000, so the note holds 300,001 zero bytes.
            ' Deleting it leaves that room unused in the file.
            Assert.True(modMain.clsSafe.FileAddNote("big", "", cls_SafeDB.FILETYPE.NOTE, New MemoryStream(New Byte(300000) {})))
            Assert.True(modMain.clsSafe.FileDeleteNote(CInt(modMain.clsSafe.FileList().Rows(0)("ID"))))
            Dim strSafe As String = modMain.clsSafe.DBPATH
            ' Disposed and set to Nothing so the safe file is closed, as it would be on the login
            ' screen, before maintenance works on it.
            modMain.clsSafe.Dispose()
            modMain.clsSafe = Nothing
            Dim lngBefore As Long = New FileInfo(strSafe).Length

            RunMaintenance(0, Sub(dtv) Assert.Equal("t5maint", dtv.Items("dtvcbxSafe").Text))
            ' Compaction must bring the file below half its former size and leave no temporary
            ' .tmp file beside it.
            Assert.True(New FileInfo(strSafe).Length < lngBefore / 2)
            Assert.False(File.Exists(strSafe & ".tmp"))

            RunMaintenance(1, Sub(dtv)
                                  CType(dtv.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedItem = "\My Documents"
                                  dtv.Items("dtvtxtFileName").Text = strBackUp
                              End Sub)
            Assert.True(File.Exists(strFile))

            ' Changed after the backup: another safe, an icon gone.
            Assert.True(modMain.clsSettings.SafeCreate("t5later", strDir & "\t5later.mcu"))
            ' The first icon file is deleted so the restore has to bring it back from the backup.
            Dim strIcon As String = Directory.GetFiles(strDir & "\icons")(0)
            File.Delete(strIcon)

            RunMaintenance(2, Sub(dtv)
                                  CType(dtv.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedItem = "\My Documents"
                                  CType(dtv.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedItem = strBackUp
                              End Sub)
            Dim dtSafes As DataTable = modMain.clsSettings.SafeGetList()
            ' Only t5maint remains: the restore replaced the settings and dropped t5later, which
            ' was added after the backup.
            Assert.Equal(1, dtSafes.Rows.Count)
            Assert.Equal("t5maint", dtSafes.Rows(0)("Name").ToString)
            Assert.True(File.Exists(strIcon))
        Finally
            File.Delete(strFile)
            ' Also removes the name with modMain's ZIP extension appended, in the same folder as
            ' the backup.
            File.Delete(strFile & modMain.strExtensionZIP)
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
