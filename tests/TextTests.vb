' Tests in the modMain collection that start the program, check each message key and help key
' against the loaded texts, and stop the program again. Message texts must differ from their keys,
' and help texts must point at an image that exists in the log-in form's small image list.
Imports myCodes

''' <summary>
''' The shipped texts: every key the screens, messages and help pages ask for has its English
''' text, so no screen shows a key name.
''' </summary>
<Collection("modMain")>
Public Class TextTests

    <Fact>
    Public Sub EveryMessageKey_HasAText()
        ' The returned directory must be passed back to StopProgram, which the Finally block does
        ' even after a failed assertion.
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim lstMissing As New List(Of String)
            For Each strKey As String In TextKeys.Messages
                Dim strText As String = modMain.intLT.getMessage(strKey)
                ' A lookup that returns the key itself, or only blanks, counts as a missing text.
                If strText = strKey OrElse strText.Trim = "" Then lstMissing.Add(strKey)
            Next
            Assert.Empty(lstMissing)

            ' Keys written in another case by some callers give the same text.
            Assert.Equal(modMain.intLT.getMessage("msgCapt_Question"), modMain.intLT.getMessage("MsgCapt_Question"))
            Assert.Equal(modMain.intLT.getMessage("msgQ_ChangeCards"), modMain.intLT.getMessage("MsgQ_ChangeCards"))
            Assert.Equal(modMain.intLT.getMessage("msgInf_PasswordNotSupplied"), modMain.intLT.getMessage("msginf_PasswordNotSupplied"))
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub EveryHelpKey_IsAnImageOfTheListAndAText_OverviewHasItsEightParts()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim intHelp As New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.HELP, modMain.strLanguageDefault)
            Dim iImages As Integer = modMain.frmLogIn.limgSmall.Images.Count
            Dim lstBad As New List(Of String)
            Dim iIndex As Integer
            For Each strKey As String In TextKeys.Help
                ' Overview has its own format and is checked after the loop.
                If strKey = "Overview" Then Continue For
                Dim saParts() As String = intHelp.getMessage(strKey).Split("|"c)
                ' Each help text must be index|text: with five images, "3|Cards" passes while
                ' "5|Cards" or "3| " fails.
                If saParts.Length <> 2 OrElse Not Integer.TryParse(saParts(0), iIndex) OrElse iIndex < 0 OrElse iIndex >= iImages _
                   OrElse saParts(1).Trim = "" Then lstBad.Add(strKey)
            Next
            Assert.Empty(lstBad)

            Dim saOverview() As String = intHelp.getMessage("Overview").Split("|"c)
            Assert.Equal(8, saOverview.Length)
            ' An empty part, as from two bars side by side, fails here.
            Assert.DoesNotContain("", saOverview)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

End Class
