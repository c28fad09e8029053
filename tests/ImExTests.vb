' Drives the import and export screen against a fresh safe by queuing a dialog handler and then
' opening the screen modally, so the handler is in place before ShowDialog. One test fills a
' category and a record with XML-special characters, exports them twice and reads the written .xml
' and .txt files back. The other test tries an import on the unregistered program and checks both
' the refusal message and that no category arrived. RunImEx serves both tests and returns the text
' of the message that an import brings.
Imports System.IO
Imports myCodes

''' <summary>
''' Import and export of the records (frm_ImEx, cls_SafeDB.DataExport): XML and text exports hold
''' the records; the import stays behind the licence check.
''' </summary>
<Collection("modMain")>
Public Class ImExTests

    ''' <summary>
    ''' Runs frm_ImEx with the action, type and location\name (or file) and OK; an import answers
    ''' the message that comes with OK, keeps its text and cancels.
    ''' </summary>
    Private Shared Function RunImEx(ByVal iAction As Integer, ByVal iType As Integer, ByVal strName As String, ByVal strPassword As String) As String
        ' Stays Nothing for an export, because only the import branch queues a message handler.
        Dim strMessage As String = Nothing
        TestEnv.OnDialog(Sub(frm)
                             Dim frmImEx As frm_ImEx = DirectCast(frm, frm_ImEx)
                             CType(frmImEx.dtvImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = iAction
                             CType(frmImEx.dtvImEx.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = iType
                             CType(frmImEx.dtvImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedItem = "\My Documents"
                             ' Action index 0 is the import branch: it picks an existing file from
                             ' a list and takes a password. Any other index exports under a typed
                             ' file name.
                             If iAction = 0 Then
                                 CType(frmImEx.dtvImEx.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedItem = strName
                                 frmImEx.dtvImEx.Items("dtvtxtPassword").Text = strPassword
                             Else
                                 frmImEx.dtvImEx.Items("dtvtxtFileName").Text = strName
                             End If
                             ' Queued before OK, so it is already waiting for the message that OK
                             ' brings. After that message the import screen is still open, and
                             ' Cancel closes it so ShowDialog returns.
                             If iAction = 0 Then TestEnv.OnDialog(Sub(msg)
                                                                       strMessage = TestEnv.DialogText(msg)
                                                                       TestEnv.ClickButton(msg, "OK")
                                                                   End Sub)
                             TestEnv.ClickToolBar(frmImEx, TBARITEM.OK)
                             If iAction = 0 Then TestEnv.ClickToolBar(frmImEx, TBARITEM.CANCEL)
                         End Sub)
        Dim frmRun As New frm_ImEx(TBARTYPE.CANCELOKHELP)
        frmRun.ShowDialog()
        frmRun.Dispose()
        Return strMessage
    End Function

    <Fact>
    Public Sub Export_XmlAndTextHoldTheRecords()
        Dim strDir As String = TestEnv.StartProgram()
        ' Eight hex characters of a new GUID give a name that no earlier run left behind, e.g.
        ' "t5export3f2a9c1b".
        Dim strName As String = "t5export" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim strBase As String = "\My Documents\" & strName
        Try
            TestEnv.OpenNewSafe(strDir, "t5ex", "")
            ' The description here and the password below hold &, < and >. The XML asserts
            ' therefore show that these characters come back unchanged after export and
            ' XmlDocument.Load.
            Assert.True(modMain.clsSafe.CategoryAdd("Web", "sites & <mail>", ""))
            Dim strCard As String = modMain.clsSettings.CardsGetList().Rows(0)("Name").ToString
            Dim iCat As Integer = CInt(modMain.clsSafe.CategoryList().Rows(0)("ID"))
            Assert.True(modMain.clsSafe.ItemAdd(iCat, strCard, New String() {"Mail", "t5user", "pa55<&>word"}))

            ' Type 0 writes strBase & ".xml" and type 1 writes strBase & ".txt", as the file reads
            ' below show.
            RunImEx(1, 0, strName, "")
            Dim xmlExport As New Xml.XmlDocument
            xmlExport.Load(strBase & ".xml")
            Assert.Equal("Web", xmlExport.SelectSingleNode("//Category/Name").InnerText)
            Assert.Equal("sites & <mail>", xmlExport.SelectSingleNode("//Category/Description").InnerText)
            Assert.Equal("t5user", xmlExport.SelectSingleNode("//Record/Field01").InnerText)
            Assert.Equal("pa55<&>word", xmlExport.SelectSingleNode("//Record/Field02").InnerText)

            RunImEx(1, 1, strName, "")
            Dim strText As String = File.ReadAllText(strBase & ".txt")
            ' In the text export each checked value follows a tab and ends its line with CRLF, and
            ' the XML characters stay literal.
            Assert.Contains(vbTab & "Web" & vbCrLf, strText)
            Assert.Contains(vbTab & "t5user" & vbCrLf, strText)
            Assert.Contains(vbTab & "pa55<&>word" & vbCrLf, strText)
        Finally
            ' File.Delete does nothing for a missing file, so this cleanup also holds when an
            ' export stopped before writing.
            File.Delete(strBase & ".xml")
            File.Delete(strBase & ".txt")
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub LiteImport_RefusedToAnUnregisteredProgram()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t5im", "")
            ' An empty file name with the password "lite" is enough to reach the licence check.
            ' RunImEx returns the text of that check's message, which must equal
            ' msgInf_NotRegistered2.
            Assert.Equal(modMain.intLT.getMessage("msgInf_NotRegistered2"), RunImEx(0, 0, "", "lite"))
            ' Zero categories afterwards shows that the refused import wrote nothing into the new
            ' safe.
            Assert.Equal(0, modMain.clsSafe.CategoryList().Rows.Count)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
