Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Helpers the screens share: storage locations and their files, the card icons, starting a
''' program and the password generator.
''' </summary>
Public Class int_pW_Helper

#Region "Enums"

    ''' <summary>
    ''' Character sets of the password generator, in the order of frm_PWGen's type list.
    ''' </summary>
    Public Enum PWGENTYPE
        Numeric
        AlphaUpper
        AlphaLower
        AlphaMixed
        AlphaNumUpper
        AlphaNumLower
        AlphaNumMixed
    End Enum

#End Region

#Region "Vars"

    Private Const strDigits As String = "0123456789"
    Private Const strUpper As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Private Const strLower As String = "abcdefghijklmnopqrstuvwxyz"

    ''' <summary>
    ''' Image files LoadIcons takes from the icon folder.
    ''' </summary>
    Private ReadOnly saIconExt() As String = New String() {".png", ".bmp", ".gif", ".jpg", ".jpeg", ".ico"}

#End Region

#Region "Methods"

    ''' <summary>
    ''' Storage locations as root folders, e.g. "\My Documents", "\Storage Card". With MainMemory the
    ''' main memory's "\My Documents" comes first; then every storage card, which the device shows
    ''' as a root folder flagged Temporary (or named "Storage Card").
    ''' </summary>
    Public Function FindStorageCards(ByVal MainMemory As Boolean) As String()
        Dim alCards As New ArrayList

        If MainMemory Then alCards.Add("\My Documents")

        Try
            For Each diCard As DirectoryInfo In New DirectoryInfo("\").GetDirectories()
                If (diCard.Attributes And FileAttributes.Temporary) = FileAttributes.Temporary Or diCard.Name = "Storage Card" Then
                    alCards.Add("\" & diCard.Name)
                End If
            Next
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FindStorageCards")
        End Try

        Return CType(alCards.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' Names (with extension, without folder) of the files in Folder with the extension Extension
    ''' (given without dot), sorted; none when the folder does not exist.
    ''' </summary>
    Public Function FindFilesInFolder(ByVal Folder As String, ByVal Extension As String) As String()
        If Not Directory.Exists(Folder) Then Return New String() {}

        Dim saFiles() As String = Directory.GetFiles(Folder, "*." & Extension)
        For i As Integer = 0 To saFiles.Length - 1
            saFiles(i) = Path.GetFileName(saFiles(i))
        Next
        Array.Sort(saFiles)

        Return saFiles
    End Function

    ''' <summary>
    ''' Loads the card icons from the "icons" folder of the program into Images and returns their
    ''' names (file names without extension) in image order; Icons gets a new name to image index
    ''' table. With a NoIcon image, it takes index 0 under the name "" (cards without icon, and
    ''' unknown names, which read as index 0).
    ''' </summary>
    Public Function LoadIcons(ByVal Images As ImageList, ByVal NoIcon As Image, ByRef Icons As Hashtable) As String()
        Dim alNames As New ArrayList
        Dim strName As String
        Dim fsIcon As FileStream
        Dim imgIcon As Image

        Images.Images.Clear()
        Icons = New Hashtable

        If Not NoIcon Is Nothing Then
            Images.Images.Add(NoIcon)
            alNames.Add("")
            Icons.Add("", 0)
        End If

        If Directory.Exists(strAppPath & "\icons") Then
            Dim saFiles() As String = Directory.GetFiles(strAppPath & "\icons")
            Array.Sort(saFiles)

            For Each strFile As String In saFiles
                strName = Path.GetFileNameWithoutExtension(strFile)
                If Array.IndexOf(saIconExt, Path.GetExtension(strFile).ToLower) < 0 OrElse Icons.ContainsKey(strName) Then Continue For

                Try
                    ' Read through a stream; the copy keeps the image usable once the file is closed.
                    fsIcon = New FileStream(strFile, FileMode.Open, FileAccess.Read)
                    imgIcon = Image.FromStream(fsIcon)
                    Images.Images.Add(New Bitmap(imgIcon))
                    imgIcon.Dispose()
                    alNames.Add(strName)
                    Icons.Add(strName, Images.Images.Count - 1)
                Catch ex As Exception
                    LogError(ex, Me.ToString & ".LoadIcons")
                Finally
                    If Not fsIcon Is Nothing Then fsIcon.Close()
                    fsIcon = Nothing
                End Try
            Next
        End If

        Return CType(alNames.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' Starts a program, e.g. the browser with an address.
    ''' </summary>
    Public Sub Execute(ByVal FileName As String, ByVal Arguments As String)
        Try
            OpenNETCF.Diagnostics.Process.Start(FileName, Arguments)
        Catch ex As Exception
            LogError(ex, Me.ToString & ".Execute")
        End Try
    End Sub

    ''' <summary>
    ''' A random password of Length characters from the set of Type, drawn with a cryptographic
    ''' random generator so every character of the set is equally likely.
    ''' </summary>
    Public Function PWGen(ByVal Length As Integer, ByVal Type As PWGENTYPE) As String
        Dim strChars As String

        Select Case Type
            Case PWGENTYPE.Numeric
                strChars = strDigits
            Case PWGENTYPE.AlphaUpper
                strChars = strUpper
            Case PWGENTYPE.AlphaLower
                strChars = strLower
            Case PWGENTYPE.AlphaMixed
                strChars = strUpper & strLower
            Case PWGENTYPE.AlphaNumUpper
                strChars = strUpper & strDigits
            Case PWGENTYPE.AlphaNumLower
                strChars = strLower & strDigits
            Case Else
                strChars = strUpper & strLower & strDigits
        End Select

        Dim sbPassword As New StringBuilder
        Dim rngRandom As New RNGCryptoServiceProvider
        Dim baRandom(0) As Byte
        ' Bytes from the incomplete last round of the set are dropped, so no character is favoured.
        Dim iLimit As Integer = 256 - (256 Mod strChars.Length)

        Do While sbPassword.Length < Length
            rngRandom.GetBytes(baRandom)
            If baRandom(0) < iLimit Then sbPassword.Append(strChars.Chars(baRandom(0) Mod strChars.Length))
        Loop

        Return sbPassword.ToString
    End Function

#End Region

End Class
