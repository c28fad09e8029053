Imports System.IO
Imports System.Text
Imports System.Collections.Generic

''' <summary>
''' The program's texts. Each instance reads one plain text file from strAppPath\lang\ once, when it
''' is created: "myCodes.en.txt" for the screen and message texts, "myCodes.en.help.txt" for the
''' help pages. The file is UTF-8 with one "key=text" per line; "\n" in a text stands for a line
''' break, and blank lines and lines starting with # are skipped. Keys are looked up without regard
''' to case, and a key with no text comes back as it is, so a missing text shows on the screen.
''' </summary>
Public Class int_pW_LanguageText

#Region "Enums"

    ''' <summary>
    ''' TEXT is the file of screen and message texts, HELP the file of help pages.
    ''' </summary>
    Public Enum FileType
        TEXT
        HELP
    End Enum

#End Region

#Region "Vars"

    ''' <summary>
    ''' Texts by key, filled once by the constructor.
    ''' </summary>
    Private dicTexts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

#End Region

#Region "Methods"

    ''' <summary>
    ''' For example ("myCodes", FileType.HELP, "en") reads strAppPath\lang\myCodes.en.help.txt. A
    ''' missing file leaves the instance without texts.
    ''' </summary>
    Public Sub New(ByVal App As String, ByVal Type As FileType, ByVal Language As String)

        Dim strFile As String = modMain.strAppPath & "\lang\" & App & "." & Language
        If Type = FileType.HELP Then
            strFile = strFile & ".help.txt"
        Else
            strFile = strFile & ".txt"
        End If

        If Not File.Exists(strFile) Then Exit Sub

        Dim strLine As String
        Dim iPos As Integer
        For Each strLine In File.ReadAllLines(strFile, Encoding.UTF8)
            strLine = strLine.Trim
            ' Blank lines, comments and lines without "=" carry no text.
            If strLine = "" OrElse strLine.StartsWith("#") Then Continue For
            iPos = strLine.IndexOf("="c)
            If iPos < 1 Then Continue For
            ' Only the first "=" separates, so a text may contain "=" itself.
            dicTexts(strLine.Substring(0, iPos).Trim) = strLine.Substring(iPos + 1).Trim.Replace("\n", vbCrLf)
        Next

    End Sub

    ''' <summary>
    ''' The text of Key, e.g. "msgCapt_Notice" and "MSGCAPT_NOTICE" give the same text. A key that
    ''' is not in the file is returned unchanged.
    ''' </summary>
    Public Function getMessage(ByVal Key As String) As String

        Dim strText As String = Nothing
        If dicTexts.TryGetValue(Key, strText) Then Return strText
        Return Key

    End Function

#End Region

End Class
