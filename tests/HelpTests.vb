Imports System.IO
Imports myCodes

''' <summary>
''' Help pages (a screen's help button opens frm_Help with its pages) and the first-start
''' assistant (first steps, then a first safe through frm_DB; at the first login the offer of a
''' first category).
''' </summary>
<Collection("modMain")>
Public Class HelpTests

    ''' <summary>The texts of the help list's rows (column 1) and their image indexes (column 0).</summary>
    Private Function HelpRows(ByVal frm As Form) As List(Of String)
        Dim lstRows As New List(Of String)
        Dim rows As Resco.Controls.RowCollection = DirectCast(frm, frm_Help).ladvHelp.DataRows
        For i As Integer = 0 To rows.Count - 1
            lstRows.Add(CStr(rows(i).Item(0)) & "|" & CStr(rows(i).Item(1)))
        Next
        Return lstRows
    End Function

    <Fact>
    Public Sub HelpButton_ShowsTheScreensPages_AndItsToolbarClosesIt()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim intHelp As New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.HELP, modMain.strLanguageDefault)
            Dim lstExpected As New List(Of String)
            For Each strKey As String In New String() {"Help_DB1", "Help_DB2", "Help_DB3", "Help_cmdCancel", "Help_cmdOK", "Help_cmdHelp"}
                lstExpected.Add(intHelp.getMessage(strKey))
            Next
            Dim lstRows As List(Of String) = Nothing
            Dim frmHelp As Form = Nothing

            Dim frmDB As New frm_DB(TBARTYPE.CANCELOKHELP, 0)
            TestEnv.OnDialog(Sub(frm) TestEnv.ClickToolBar(frm, TBARITEM.HELP))
            TestEnv.OnDialog(Sub(frm)
                                 frmHelp = frm
                                 lstRows = HelpRows(frm)
                                 TestEnv.ClickToolBar(frm, TBARITEM.HELP)
                             End Sub)
            TestEnv.OnDialog(Sub(frm) TestEnv.ClickToolBar(frm, TBARITEM.CANCEL))
            frmDB.ShowDialog()
            frmDB.Dispose()

            Assert.Equal(lstExpected, lstRows)
            ' The help closed and went back to the screen, which the last action cancelled.
            Assert.True(frmHelp.IsDisposed)
            Assert.Equal(0, TestEnv.PendingDialogs)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub Assistant_ShowsFirstStepsWithOverview_ThenCreatesTheFirstSafe()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strName As String = "t6assist" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Try
            Dim lstRows As List(Of String) = Nothing
            TestEnv.Answer("OK")
            TestEnv.OnDialog(Sub(frm)
                                 lstRows = HelpRows(frm)
                                 TestEnv.ClickToolBar(frm, TBARITEM.HELP)
                             End Sub)
            ' The user first cancels the new safe, chooses to try again, then creates a plain one.
            TestEnv.OnDialog(Sub(frm) TestEnv.ClickToolBar(frm, TBARITEM.CANCEL))
            TestEnv.Answer("Yes")
            TestEnv.OnDialog(Sub(frm)
                                 Dim dtvDB As Resco.Controls.DetailView = DirectCast(frm, frm_DB).dtvDB
                                 dtvDB.Items("dtvtxtName").Text = strName
                                 DirectCast(dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).Checked = False
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)

            Assert.True(New cls_Assistent().Assistent(modMain.frmLogIn.limgSmall))
            Assert.Equal(0, TestEnv.PendingDialogs)

            ' First steps: 13 pages and the overview after the first one.
            Dim saOverview() As String = New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.HELP, modMain.strLanguageDefault).getMessage("Overview").Split("|"c)
            Assert.Equal(14, lstRows.Count)
            Assert.StartsWith(saOverview(0) & "|" & saOverview(1), lstRows(1))

            Dim strPath As String = ""
            Dim boolSafe As Boolean = True
            Dim iID As Integer
            modMain.clsSettings.SafeGetActive(strPath, boolSafe, iID)
            Assert.False(boolSafe)
            Assert.True(File.Exists(strPath))
            Assert.Contains(strName, strPath)
        Finally
            TestEnv.StopProgram(strDir)
            For Each strFile As String In Directory.GetFiles("\My Documents" & modMain.strFolderData, strName & ".*")
                File.Delete(strFile)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub SecondStep_OffersTheFirstCategory_OnlyInASafeWithout()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t6second", "")
            TestEnv.Answer("Yes")
            TestEnv.OnDialog(Sub(frm)
                                 DirectCast(frm, frm_Category).dtvCategory.Items("dtvtxtName").Text = "Bank"
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            ' No card chosen: the category gets the standard card.
            TestEnv.Answer("OK")
            Assert.True(New cls_Assistent().SecondStep(modMain.frmLogIn.limgSmall, modMain.clsSafe))
            Assert.Equal(0, TestEnv.PendingDialogs)
            Assert.Equal("Bank", CStr(modMain.clsSafe.CategoryList.Rows(0)("Name")))

            ' With a category there, nothing is asked.
            Assert.False(New cls_Assistent().SecondStep(modMain.frmLogIn.limgSmall, modMain.clsSafe))
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
