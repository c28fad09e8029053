' Tests safe storage end to end. Each test creates a safe through modMain.clsSettings, opens it
' with a fresh cls_SafeDB, fills it with FillSafe and checks it with CheckSafe after reopening,
' re-keying, switching between plain and encrypted, or compacting. xUnit builds a new instance for
' each test, so the field initializer starts the program in a new folder and Dispose stops it. The
' Collection attribute keeps these tests from running in parallel with others that share modMain.
' IsPlainFile reads the file header directly, so encryption is checked on disk and not only
' through the classes under test.
Imports System.IO
Imports System.Text
Imports myCodes

''' <summary>
''' Safes (databases) through the program's own classes: cls_FirstRun makes the settings database,
''' cls_SettingsDB creates, registers, re-keys and compacts safes, cls_SafeDB opens them and stores
''' categories and items. Each test starts the program in its own folder (TestEnv.StartProgram).
''' </summary>
<Collection("modMain")>
Public Class DatabaseTests
    Implements IDisposable

#Region "Setup"

    ''' <summary>The program folder of StartProgram; the safes go there too.</summary>
    Private strDir As String = TestEnv.StartProgram()

    ''' <summary>
    ''' xUnit calls this after each test. It stops the program that this instance's field
    ''' initializer started.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        TestEnv.StopProgram(strDir)
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Creates a safe (the new one becomes active) and returns its ID from the settings database.
    ''' </summary>
    Private Function CreateSafe(ByVal strName As String, ByVal strFile As String, ByVal boolSafe As Boolean, ByVal strPassword As String) As Integer
        ' SafeCreate must succeed before the registry is read back. SafeGetActive returns the name
        ' and fills the path, the encryption flag and the ID through its ByRef arguments, so the
        ' asserts confirm the new safe was stored as given and made active.
        Assert.True(modMain.clsSettings.SafeCreate(strName, strFile, boolSafe, strPassword))
        Dim strPath As String = ""
        Dim boolEncrypted As Boolean
        Dim iID As Integer
        Assert.Equal(strName, modMain.clsSettings.SafeGetActive(strPath, boolEncrypted, iID))
        Assert.Equal(strFile, strPath)
        Assert.Equal(boolSafe, boolEncrypted)
        Return iID
    End Function

    ''' <summary>True when the file starts with the plain SQLite header (not encrypted).</summary>
    Private Shared Function IsPlainFile(ByVal strFile As String) As Boolean
        ' Sixteen bytes are read, but only the first 15 are compared, because the 16th byte of the
        ' SQLite header is a terminating zero. If the file is shorter, Read leaves the rest of the
        ' array zero, so the comparison fails and the method returns False.
        Dim baHeader(15) As Byte
        Using fsFile As New FileStream(strFile, FileMode.Open, FileAccess.Read)
            fsFile.Read(baHeader, 0, 16)
        End Using
        Return Encoding.ASCII.GetString(baHeader, 0, 15) = "SQLite format 3"
    End Function

    ''' <summary>
    ''' Adds a category with two items to the open safe and returns the category's ID.
    ''' </summary>
    Private Shared Function FillSafe(ByVal clsDB As cls_SafeDB) As Integer
        ' The apostrophe here, and the quote and question mark in the item's password field, check
        ' that such characters are stored and read back unchanged.
        Assert.True(clsDB.CategoryAdd("Web", "it's mine", "lblStandard"))
        Dim dtCategories As DataTable = clsDB.CategoryList()
        Assert.Equal(1, dtCategories.Rows.Count)
        ' The ID is read back instead of assumed; CheckSafe then asserts that it is 1.
        Dim iCategory As Integer = CInt(dtCategories.Rows(0)("ID"))
        ' Each string becomes one field in order (Field00, Field01, Field02), as CheckSafe reads
        ' them. The second item has only two fields.
        Assert.True(clsDB.ItemAdd(iCategory, "lblStandard", New String() {"Mail", "user@example.org", "p'w?"}))
        Assert.True(clsDB.ItemAdd(iCategory, "lblStandard", New String() {"Bank", "1234"}))
        Return iCategory
    End Function

    ''' <summary>
    ''' Checks the category and items FillSafe stored.
    ''' </summary>
    Private Shared Sub CheckSafe(ByVal clsDB As cls_SafeDB)
        Dim dtCategories As DataTable = clsDB.CategoryList()
        Assert.Equal(1, dtCategories.Rows.Count)
        Assert.Equal("Web", CStr(dtCategories.Rows(0)("Name")))
        Assert.Equal("it's mine", CStr(dtCategories.Rows(0)("Description")))
        Dim iCategory As Integer = CInt(dtCategories.Rows(0)("ID"))
        ' The first category in a new safe gets ID 1. The compaction test relies on this when it
        ' adds an item to category 1 directly.
        Assert.Equal(1, iCategory)
        Assert.Equal(2, clsDB.ItemCount(iCategory))

        Dim dtItems As DataTable = clsDB.ItemList(iCategory)
        Assert.Equal(2, dtItems.Rows.Count)
        ' Ordered by Field00: Bank, Mail. Item IDs start at 0.
        Assert.Equal("Bank", CStr(dtItems.Rows(0)("Field00")))
        Assert.Equal("Mail", CStr(dtItems.Rows(1)("Field00")))
        Assert.Equal("p'w?", CStr(dtItems.Rows(1)("Field02")))
        ' Mail was added first and got ID 0, and Bank got ID 1. The list order (Bank, Mail) is
        ' therefore the reverse of the ID order, which shows that the list is sorted by Field00
        ' and not by insertion.
        Assert.Equal(0, CInt(dtItems.Rows(1)("ID")))
        Assert.Equal(1, CInt(dtItems.Rows(0)("ID")))
        ' ItemLoad takes an item ID, so 0 loads the Mail item as a single row, including Field01,
        ' which the list assertions did not check.
        Dim drItem As DataRow = clsDB.ItemLoad(0)
        Assert.Equal("user@example.org", CStr(drItem("Field01")))
    End Sub

    ''' <summary>
    ''' True when the safe opens with the password ("" = plain); the connection is closed again.
    ''' </summary>
    Private Shared Function CanOpen(ByVal strFile As String, ByVal iID As Integer, ByVal strPassword As String) As Boolean
        ' A separate object leaves modMain.clsSafe untouched. An empty password selects the
        ' SafeOpen overload without an argument, which is the one used for plain safes.
        Dim clsDB As New cls_SafeDB(strFile, iID)
        Dim boolOpen As Boolean
        If strPassword = "" Then
            boolOpen = clsDB.SafeOpen()
        Else
            boolOpen = clsDB.SafeOpen(strPassword)
        End If
        ' Disposing right away keeps this probe from holding a connection while the test goes on
        ' to reopen or rewrite the file.
        clsDB.Dispose()
        Return boolOpen
    End Function

#End Region

#Region "Tests"

    <Fact>
    Public Sub PlainSafe_CreateOpenAddRead()
        ' strDir has no trailing separator, so the backslash joins the parts. Plain safes use .mcu
        ' and encrypted ones .mcs, as the rename in EncryptedSafe_ToPlainAndBack shows.
        Dim strFile As String = strDir & "\Plain.mcu"
        Dim iID As Integer = CreateSafe("Plain", strFile, False, "")
        Assert.True(IsPlainFile(strFile))

        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen())
        Dim iCategory As Integer = FillSafe(modMain.clsSafe)
        ' The active category is kept by the safe and read back as an ID, with its name returned
        ' through the ByRef argument.
        Assert.True(modMain.clsSafe.CategorySetActive(iCategory))
        Dim strName As String = ""
        Assert.Equal(iCategory, modMain.clsSafe.CategoryGetActive(strName))
        Assert.Equal("Web", strName)
        ' The safe is closed before the second object opens the file, so CheckSafe reads what the
        ' first connection wrote.
        Assert.True(modMain.clsSafe.SafeClose())

        ' Read back through a new connection.
        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen())
        CheckSafe(modMain.clsSafe)
    End Sub

    <Fact>
    Public Sub EncryptedSafe_RefusesWrongPasswordAndOpensWithRightOne()
        Dim strFile As String = strDir & "\Secret.mcs"
        ' The password has a space and an apostrophe, so it must reach the encryption key intact.
        Dim iID As Integer = CreateSafe("Secret", strFile, True, "pa ss'1")
        Assert.False(IsPlainFile(strFile))

        ' A wrong password and an open with no password must both fail. CanOpen maps "" to the
        ' SafeOpen overload without an argument.
        Assert.False(CanOpen(strFile, iID, "wrong"))
        Assert.False(CanOpen(strFile, iID, ""))

        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen("pa ss'1"))
        ' SAFE reports True for a safe opened with a password.
        Assert.True(modMain.clsSafe.SAFE)
        FillSafe(modMain.clsSafe)
        Assert.True(modMain.clsSafe.SafeClose())

        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen("pa ss'1"))
        CheckSafe(modMain.clsSafe)
    End Sub

    <Fact>
    Public Sub EncryptedSafe_PasswordChange()
        Dim strFile As String = strDir & "\Change.mcs"
        Dim iID As Integer = CreateSafe("Change", strFile, True, "old")
        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen("old"))
        FillSafe(modMain.clsSafe)

        ' A wrong old password is reported through WrongPass and changes nothing.
        Dim boolWrongPass As Boolean = False
        ' SafePasswordChange acts on the active safe, which CreateSafe just made this one. With a
        ' wrong old password it returns False, sets the ByRef flag, leaves no file with .tmp
        ' appended, and the old password still opens the safe.
        Assert.False(modMain.clsSettings.SafePasswordChange("bad", "new", boolWrongPass))
        Assert.True(boolWrongPass)
        Assert.False(File.Exists(strFile & ".tmp"))
        Assert.True(CanOpen(strFile, iID, "old"))

        boolWrongPass = False
        Assert.True(modMain.clsSettings.SafePasswordChange("old", "new", boolWrongPass))
        Assert.False(boolWrongPass)
        Assert.False(File.Exists(strFile & ".tmp"))
        ' modMain.clsSafe, opened with "old" before the change, can still read the data
        ' afterwards. A new open with "old" is then refused.
        CheckSafe(modMain.clsSafe)
        Assert.False(CanOpen(strFile, iID, "old"))
    End Sub

    <Fact>
    Public Sub EncryptedSafe_ToPlainAndBack()
        Dim strFile As String = strDir & "\Switch.mcs"
        Dim iID As Integer = CreateSafe("Switch", strFile, True, "pw")
        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen("pw"))
        FillSafe(modMain.clsSafe)

        ' Wrong password: reported, the safe stays as it was.
        Dim boolWrongPass As Boolean = False
        ' False requests a plain safe. With a wrong password the call fails, sets the flag, and
        ' the .mcs file stays in place.
        Assert.False(modMain.clsSettings.SafePasswordStateChange("bad", False, boolWrongPass))
        Assert.True(boolWrongPass)
        Assert.True(File.Exists(strFile))

        ' Encrypted -> plain: the file gets the unsafe extension and the registry follows.
        boolWrongPass = False
        Assert.True(modMain.clsSettings.SafePasswordStateChange("pw", False, boolWrongPass))
        ' After the switch the file keeps its name and folder but takes the .mcu extension. The
        ' .mcs file is gone and the new file has the plain header.
        Dim strPlain As String = strDir & "\Switch.mcu"
        Assert.False(File.Exists(strFile))
        Assert.True(IsPlainFile(strPlain))
        Dim strPath As String = ""
        ' Presetting True means the assert below proves that SafeGetActive wrote False.
        Dim boolEncrypted As Boolean = True
        Assert.Equal("Switch", modMain.clsSettings.SafeGetActive(strPath, boolEncrypted, iID))
        Assert.Equal(strPlain, strPath)
        Assert.False(boolEncrypted)
        modMain.clsSafe = New cls_SafeDB(strPlain, iID)
        Assert.True(modMain.clsSafe.SafeOpen())
        CheckSafe(modMain.clsSafe)

        ' Plain -> encrypted with a new password.
        Assert.True(modMain.clsSettings.SafePasswordStateChange("pw2", True, boolWrongPass))
        Assert.False(File.Exists(strPlain))
        Assert.False(IsPlainFile(strFile))
        Assert.Equal("Switch", modMain.clsSettings.SafeGetActive(strPath, boolEncrypted, iID))
        Assert.Equal(strFile, strPath)
        Assert.True(boolEncrypted)
        Assert.False(CanOpen(strFile, iID, "pw"))
        modMain.clsSafe = New cls_SafeDB(strFile, iID)
        Assert.True(modMain.clsSafe.SafeOpen("pw2"))
        CheckSafe(modMain.clsSafe)
    End Sub

    <Fact>
    Public Sub SafeClean_CompactsPlainAndEncryptedSafes()
        Dim strPlain As String = strDir & "\CleanPlain.mcu"
        Dim iPlain As Integer = CreateSafe("CleanPlain", strPlain, False, "")
        Dim clsDB As New cls_SafeDB(strPlain, iPlain)
        Assert.True(clsDB.SafeOpen())
        FillSafe(clsDB)
        ' The safe is closed first. SafeClean is given the ID, not this object, and the plain safe
        ' needs no password.
        clsDB.SafeClose()
        Assert.True(modMain.clsSettings.SafeClean(iPlain))
        Assert.True(IsPlainFile(strPlain))
        clsDB = New cls_SafeDB(strPlain, iPlain)
        Assert.True(clsDB.SafeOpen())
        CheckSafe(clsDB)
        clsDB.SafeClose()

        Dim strSafe As String = strDir & "\CleanSafe.mcs"
        Dim iSafe As Integer = CreateSafe("CleanSafe", strSafe, True, "pw")
        clsDB = New cls_SafeDB(strSafe, iSafe)
        Assert.True(clsDB.SafeOpen("pw"))
        FillSafe(clsDB)
        clsDB.SafeClose()

        Dim boolWrongPass As Boolean = False
        ' The encrypted safe needs the password overload. A wrong password returns False and sets
        ' the flag.
        Assert.False(modMain.clsSettings.SafeClean(iSafe, "bad", boolWrongPass))
        Assert.True(boolWrongPass)

        boolWrongPass = False
        Assert.True(modMain.clsSettings.SafeClean(iSafe, "pw", boolWrongPass))
        Assert.False(boolWrongPass)
        ' After compacting, the file is still encrypted and no .tmp file is left.
        Assert.False(IsPlainFile(strSafe))
        Assert.False(File.Exists(strSafe & ".tmp"))
        clsDB = New cls_SafeDB(strSafe, iSafe)
        Assert.True(clsDB.SafeOpen("pw"))
        CheckSafe(clsDB)
        ' New items after compacting go on from the last ID.
        Assert.True(clsDB.ItemAdd(1, "lblStandard", New String() {"Later"}))
        Dim dtItems As DataTable = clsDB.ItemList(1)
        ' Sorted by Field00, the rows are Bank, Later, Mail, so the new item is row 1 and its ID
        ' must be 2.
        Assert.Equal(2, CInt(dtItems.Rows(1)("ID")))
        clsDB.SafeClose()
    End Sub

#End Region

End Class
