Imports System.IO
Imports myCodes

''' <summary>
''' The start: the first start makes the settings database with its standard card, a second start
''' finds it; the login screen shows the active safe.
''' </summary>
<Collection("modMain")>
Public Class StartTests

    <Fact>
    Public Sub FirstStart_CreatesSettingsWithStandardCard_SecondStartFindsIt()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim dtCards As DataTable = modMain.clsSettings.CardsGetList()
            Assert.Equal(1, dtCards.Rows.Count)
            Assert.Equal(modMain.intLT.getMessage("lblStandard"), CStr(dtCards.Rows(0)("Name")))
            modMain.clsSettings.Dispose()

            ' Second start: the database is there, FirstRun leaves it alone and it opens as it was.
            Dim clsFR As New cls_FirstRun(modMain.strConfigPath)
            Assert.False(clsFR.FirstRun())
            clsFR.Dispose()
            modMain.clsSettings = New cls_SettingsDB(modMain.strConfigPath)
            Assert.True(modMain.clsSettings.LoadSettings())
            Assert.Equal(1, modMain.clsSettings.CardsGetList().Rows.Count)

            ' A settings database without its tables does not load.
            Dim strEmpty As String = "Data Source=" & strDir & "\Empty.sdf;password=DB_PASSWORD_PLACEHOLDER;encrypt database=TRUE"
            Call New System.Data.SqlServerCe.SqlCeEngine(strEmpty).CreateDatabase()
            Assert.False(New cls_SettingsDB(strDir & "\Empty.sdf").LoadSettings())
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub LoginScreen_ShowsTheActiveSafe()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Assert.True(modMain.clsSettings.SafeCreate("Home", strDir & "\Home.mcs", True, "pw"))
            modMain.frmLogIn.Show()
            Application.DoEvents()
            Assert.Equal("Home", modMain.frmLogIn.dtvLogIn.Items("dtvtxtDatabase").Text)
            Assert.True(modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)
            Assert.True(modMain.frmLogIn.Width < modMain.frmLogIn.Height)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
