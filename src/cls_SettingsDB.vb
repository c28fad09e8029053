' Keeps the application's settings, the registry of safe database files and the card templates in
' one SQL Server Compact database, opened by the constructor and held in cnSQL for the object's
' lifetime. LoadSettings copies the first Settings row into the backing fields behind the
' upper-case properties, SaveSettings writes them back, and SetLock writes only the unlock time.
' The Safe methods create, register, rename, activate, compact and re-encrypt separate safe
' database files while keeping the Safes table in step, mostly inside a transaction on cnSQL so a
' failed file step rolls the row change back. Card methods read and build Cards rows, whose
' FieldNN/TypeNN column pairs (Field00 to Field19) are addressed by zero-padded index. The backup
' regions copy the settings file or export cards as XML next to a zip of the icons folder;
' settings backup and restore close cnSQL and rebuild it through ReConnect in their Finally
' blocks.
Imports System.Data.SqlServerCe
Imports System.IO
Imports Resco.IO


Public Class cls_SettingsDB
    ''' <summary>
    ''' Path of the settings database file; kept so ReConnect and the backup methods can rebuild the
    ''' connection or copy the file.
    ''' </summary>
    Dim strConfigPath As String
    ''' <summary>
    ''' The one connection every method here shares; transactions in the Safe and import methods are
    ''' begun on it, so only one of them can be open at a time.
    ''' </summary>
    Dim cnSQL As SqlCeConnection

    ''' <summary>
    ''' Opens the connection at once, so every other method assumes cnSQL is already open.
    ''' </summary>
    Sub New(ByVal Config As String)
        Me.strConfigPath = Config
        cnSQL = New SqlCeConnection("Data Source=" & strConfigPath & ";password=DB_PASSWORD_PLACEHOLDER")
        cnSQL.Open()
    End Sub

    ''' <summary>
    ''' Builds a fresh connection object rather than reopening the old one, because the backup and
    ''' restore methods dispose cnSQL and set it to Nothing before calling this.
    ''' </summary>
    Private Sub ReConnect()
        cnSQL = New SqlCeConnection("Data Source=" & strConfigPath & ";password=DB_PASSWORD_PLACEHOLDER")
        cnSQL.Open()
    End Sub

    ''' <summary>
    ''' Reopens the existing connection object only when it is Closed; unlike ReConnect it does not
    ''' create a new object.
    ''' </summary>
    Public Sub ReOpenConnection()
        If cnSQL.State = ConnectionState.Closed Then
            cnSQL.Open()
        End If
    End Sub

    ''' <summary>
    ''' Closes and releases the connection only when it is Open; in any other state cnSQL is left as
    ''' it is.
    ''' </summary>
    Public Sub Dispose()
        If cnSQL.State = ConnectionState.Open Then
            cnSQL.Close()
            cnSQL.Dispose()
            cnSQL = Nothing
        End If
    End Sub

    'Load settings from database---------------------------------------------------------
    Public Function LoadSettings() As Boolean
        ' Reads the first row of Settings by column ordinal: 0 password, 1 safe mode, 2 idle time,
        ' 3 sound, 4 unlock time, 5 default storage, plus Mode1 by name. Any exception, such as an
        ' empty table or a NULL column, makes the function return False with the properties only
        ' partly filled.
        Dim cmdSQL As SqlCeCommand
        Dim drSQL As SqlCeDataReader

        Try
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.CommandText = "SELECT * FROM Settings"
            drSQL = cmdSQL.ExecuteReader

            With drSQL
                .Read()
                DEFAULTSTORAGE = .GetSqlString(5).ToString
                IDLETIME = .GetSqlInt32(2).Value
                PASSWORD = .GetSqlString(0).ToString
                ' Integer flags become Booleans by CBool, so any nonzero value reads as True;
                ' SaveSettings writes True back as -1.
                SAFEMODE = CBool(.GetSqlInt32(1).Value)
                SOUND = CBool(.GetSqlInt32(3).Value)
                UNLOCKTIME = .GetSqlDateTime(4).Value
                ' Mode1 holds the font size; SaveSettings writes FONTSIZE into the same column.
                FONTSIZE = CInt(.Item("Mode1"))

                .Close()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not drSQL Is Nothing Then
                drSQL.Dispose()
                drSQL = Nothing
            End If
            cmdSQL.Dispose()
            cmdSQL = Nothing
        End Try
    End Function

    'Save settings to database-----------------------------------------------------------
    Public Function SaveSettings() As Boolean
        Dim cmdSQL As SqlCeCommand

        Try
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            ' The UPDATE has no WHERE clause, so it rewrites every row of Settings; the class
            ' treats the table as a single settings row. UnlockTime is not written here, only by
            ' SetLock.
            cmdSQL.CommandText = _
                "UPDATE Settings SET Password = @Password, SafeMode = " & _
                CInt(SAFEMODE) & ", IdleTime = " & _
                IDLETIME.ToString & ", EnableSound = " & _
                CInt(SOUND) & ", DefaultStorage = @DefaultStorage, Mode1 = " & _
                FONTSIZE.ToString
            cmdSQL.Parameters.AddWithValue("@Password", PASSWORD.ToString)
            ' Goes through the DEFAULTSTORAGE getter, so when the stored folder does not exist the
            ' fallback \My Documents is what gets saved.
            cmdSQL.Parameters.AddWithValue("@DefaultStorage", DEFAULTSTORAGE)
            cmdSQL.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            cmdSQL.Dispose()
            cmdSQL = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores now plus LockTime minutes as the unlock time; for LockTime 15 the TimeSpan is 0
    ''' hours, 15 minutes, 0 seconds. Format "s" writes the sortable yyyy-MM-ddTHH:mm:ss pattern
    ''' inside quotes, and the UPDATE applies to every Settings row.
    ''' </summary>
    Public Function SetLock(ByVal LockTime As Integer) As Boolean
        Dim cmdSQL As SqlCeCommand

        Try
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.CommandText = "UPDATE Settings SET UnlockTime = '" & Format(DateTime.Now.Add(New TimeSpan(0, LockTime, 0)), "s") & "'"
            cmdSQL.ExecuteNonQuery()

            Return True
        Catch ex As Exception
            Return False
        Finally
            cmdSQL.Dispose()
            cmdSQL = Nothing
        End Try
    End Function

    'Vars--------------------------------------------------------------------------------
    Private _PASSWORD As String = ""
    Private _SAFEMODE As Boolean = True
    Private _IDLETIME As Integer
    Private _SOUND As Boolean = True
    Private _UNLOCKTIME As Date
    Private _DEFAULTSTORAGE As String
    Private _FILEOPERATION As Boolean = False
    Private _FONTSIZE As Integer = 0

    'Properties--------------------------------------------------------------------------
    Public Property PASSWORD() As String
        Get
            Return _PASSWORD
        End Get
        Set(ByVal value As String)
            _PASSWORD = value
        End Set
    End Property

    Public Property SAFEMODE() As Boolean
        Get
            Return _SAFEMODE
        End Get
        Set(ByVal value As Boolean)
            _SAFEMODE = value
        End Set
    End Property

    Public Property IDLETIME() As Integer
        Get
            Return _IDLETIME
        End Get
        Set(ByVal value As Integer)
            _IDLETIME = value
        End Set
    End Property

    Public Property SOUND() As Boolean
        Get
            Return _SOUND
        End Get
        Set(ByVal value As Boolean)
            _SOUND = value
        End Set
    End Property

    Public Property UNLOCKTIME() As Date
        Get
            Return _UNLOCKTIME
        End Get
        Set(ByVal value As Date)
            _UNLOCKTIME = value
        End Set
    End Property

    Public Property DEFAULTSTORAGE() As String
        Get
            ' Checks the folder on each read, so a storage card that was removed makes the getter
            ' return \My Documents without changing the stored value.
            If Directory.Exists(_DEFAULTSTORAGE) Then
                Return _DEFAULTSTORAGE
            Else
                Return "\My Documents"
            End If
        End Get
        Set(ByVal value As String)
            _DEFAULTSTORAGE = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the stored IDLETIME choice to seconds: 0 gives 300, 1 gives 900, 2 gives 1800, 3 gives
    ''' 3600. Any other value matches no Case and the property returns 0, the Integer default.
    ''' </summary>
    Public ReadOnly Property IDLESECS() As Integer
        Get
            Select Case IDLETIME
                Case 0
                    Return 300
                Case 1
                    Return 900
                Case 2
                    Return 1800
                Case 3
                    Return 3600
            End Select
        End Get
    End Property

    Public Property FILEOPERATION() As Boolean
        Get
            Return _FILEOPERATION
        End Get
        Set(ByVal value As Boolean)
            ' Lets pending window messages run before the flag changes, so the UI can respond
            ' around the start and end of an import or export.
            System.Windows.Forms.Application.DoEvents()
            _FILEOPERATION = value
        End Set
    End Property

    Public Property FONTSIZE() As Integer
        Get
            Return _FONTSIZE
        End Get
        Set(ByVal value As Integer)
            _FONTSIZE = value
        End Set
    End Property

    'Safes-------------------------------------------------------------------------------

    Public Function SafeCreate(ByVal Name As String, ByVal File As String, Optional ByVal Safe As Boolean = False, Optional ByVal Password As String = "") As Boolean
        ' Creates a new safe database file and registers it as the only active safe. The path must
        ' begin with a backslash and hold at least two folder levels before the file name, since
        ' the directory is built from the second and third parts of File.Split.
        Dim cnSafe As SqlCeConnection
        Dim engine As SqlCeEngine
        Dim cmdSQL As SqlCeCommand
        Dim cmdSafes As SqlCeCommand

        ' For File "\Storage Card\Safes\a.sdf" the split gives "", "Storage Card", "Safes",
        ' "a.sdf", so the folder created is \Storage Card\Safes.
        If Not Directory.Exists("\" & File.Split("\")(1) & "\" & File.Split("\")(2)) Then
            Directory.CreateDirectory("\" & File.Split("\")(1) & "\" & File.Split("\")(2))
        End If

        ' Any existing file at the target path is deleted before the new database is created.
        If System.IO.File.Exists(File) Then
            System.IO.File.Delete(File)
        End If
        'Create Database-----------------------------------------------------------------
        Try
            If Safe Then
                ' With Safe set, the database is created encrypted under Password; the same
                ' connection string must be used to open it below.
                engine = New SqlCeEngine("data source=" & File & ";password=" & Password & ";encrypt database=TRUE")
            Else
                engine = New SqlCeEngine("data source=" & File)
            End If
            engine.CreateDatabase()
        Catch ex As SqlCeException
            Return False
        Finally
            If IsNothing(engine) = False Then
                engine.Dispose()
                engine = Nothing
            End If
        End Try
        'Create Database-----------------------------------------------------------------
        If Safe Then
            cnSafe = New SqlCeConnection("data source=" & File & ";password=" & Password & ";encrypt database=TRUE")
        Else
            cnSafe = New SqlCeConnection("data source=" & File)
        End If
        cnSafe.Open()
        Try
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSafe
            ' Category IDs start at 1 while Item and FileStore IDs start at 0; Item carries twenty
            ' text fields, Field00 to Field19, one for each card field slot.
            cmdSQL.CommandText = "CREATE TABLE Category ( ID int IDENTITY(1,1) PRIMARY KEY, Name nvarchar(128) NOT NULL, Description nvarchar(255) DEFAULT '', CardDefault nvarchar(64) DEFAULT '', Active int DEFAULT 0, TimeStamp datetime DEFAULT GETDATE())"
            cmdSQL.ExecuteNonQuery()
            cmdSQL.CommandText = "CREATE TABLE Item ( ID int IDENTITY(0,1) PRIMARY KEY, Category int NOT NULL, Card nvarchar(64) DEFAULT '', Field00 nvarchar(255) NOT NULL, Field01 ntext DEFAULT '', Field02 ntext DEFAULT '', Field03 ntext DEFAULT '', Field04 ntext DEFAULT '', Field05 ntext DEFAULT '', Field06 ntext DEFAULT '', Field07 ntext DEFAULT '', Field08 ntext DEFAULT '', Field09 ntext DEFAULT '', Field10 ntext DEFAULT '', Field11 ntext DEFAULT '', Field12 ntext DEFAULT '', Field13 ntext DEFAULT '', Field14 ntext DEFAULT '', Field15 ntext DEFAULT '', Field16 ntext DEFAULT '', Field17 ntext DEFAULT '', Field18 ntext DEFAULT '', Field19 ntext DEFAULT '', TimeStamp datetime DEFAULT GETDATE())"
            cmdSQL.ExecuteNonQuery()
            cmdSQL.CommandText = "CREATE TABLE FileStore ( ID int IDENTITY(0,1) PRIMARY KEY, Name nvarchar(255) NOT NULL, Description ntext DEFAULT '', Path nvarchar(255) DEFAULT '', Type int DEFAULT 0, CheckOut int DEFAULT 0, TimeStamp datetime DEFAULT GETDATE(), FileData image NOT NULL)"
            cmdSQL.ExecuteNonQuery()

            cmdSQL.Dispose()

            cnSafe.Close()
            cnSafe.Dispose()
        Catch ex As Exception
            'Log Error---------------------------------------------------------------------
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
            If IsNothing(cnSQL) = False Then
                cnSafe.Close()
                cnSafe.Dispose()
            End If
            ' If any table cannot be created, the half-built file is removed and the error is
            ' logged, so no registry row is written for it.
            System.IO.File.Delete(File)
            modMain.LogError(ex, ToString() & ".SafeCreate")
            Return False
        End Try
        'Safe in safes.config----------------------------------------------------------------
        Dim cnTrans As SqlCeTransaction
        ' Deactivating all safes and inserting the new one as active run in one transaction, so
        ' when the insert fails the previous active safe is kept.
        cnTrans = cnSQL.BeginTransaction()

        Try
            cmdSafes = New SqlCeCommand()
            cmdSafes.CommandType = CommandType.Text
            cmdSafes.Connection = cnSQL
            cmdSafes.Transaction = cnTrans
            cmdSafes.CommandText = "UPDATE Safes SET Active = 0"
            cmdSafes.ExecuteNonQuery()
            cmdSafes.CommandText = _
                "INSERT INTO Safes (Name, Path, Encrypted, Active) VALUES (@Name, @Path, " & _
                CInt(Safe) & ", 1)"
            cmdSafes.Parameters.AddWithValue("@Name", Name)
            cmdSafes.Parameters.AddWithValue("@Path", File)
            cmdSafes.ExecuteNonQuery()

            cnTrans.Commit()

            Return True

        Catch ex As Exception
            If IsNothing(cnTrans) = False Then
                cnTrans.Rollback()
            End If
            ' The database file is deleted when registration fails, so no unregistered safe file
            ' is left behind.
            System.IO.File.Delete(File)
            Return False
        Finally
            If IsNothing(cmdSafes) = False Then
                cmdSafes.Dispose()
                cmdSafes = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Registers an existing safe file as inactive, leaving the current active safe unchanged;
    ''' nothing is checked on disk.
    ''' </summary>
    Public Function SafeAdd(ByVal Name As String, ByVal File As String, Optional ByVal Safe As Boolean = False) As Boolean
        Dim cmdSQL As SqlCeCommand

        Try
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.CommandText = _
                "INSERT INTO Safes (Name, Path, Encrypted, Active) VALUES (@Name, @Path, " & _
                CInt(Safe) & ", 0)"
            cmdSQL.Parameters.AddWithValue("@Name", Name)
            cmdSQL.Parameters.AddWithValue("@Path", File)
            cmdSQL.ExecuteNonQuery()

            Return True

        Catch ex As Exception
            Return False
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Updates a safe's name or path and moves its file when the path changed. Only the update
    ''' command is enlisted in the transaction; the reading command is not.
    ''' </summary>
    Public Function SafeEdit(ByVal ID As Integer, ByVal Name As String, ByVal File As String) As Boolean
        Dim cnTrans As SqlCeTransaction
        Dim cmdSQL1 As SqlCeCommand
        Dim cmdSQL2 As SqlCeCommand
        Dim drSQL As SqlCeDataReader

        cnTrans = cnSQL.BeginTransaction()

        cmdSQL1 = New SqlCeCommand()
        cmdSQL1.CommandType = CommandType.Text
        cmdSQL1.Connection = cnSQL
        cmdSQL2 = New SqlCeCommand()
        cmdSQL2.CommandType = CommandType.Text
        cmdSQL2.Connection = cnSQL
        cmdSQL2.Transaction = cnTrans

        cmdSQL1.CommandText = "SELECT * FROM Safes WHERE ID = " & ID
        Try
            drSQL = cmdSQL1.ExecuteReader
            Do While drSQL.Read
                ' Ordinals 1 and 2 of Safes are Name and Path; the row is rewritten only when one
                ' of them differs, so an unchanged edit does nothing but commit.
                If (drSQL.GetSqlString(1).ToString <> Name) Or (drSQL.GetSqlString(2).ToString <> File) Then
                    cmdSQL2.CommandText = "UPDATE Safes SET Name = @Name, Path = @Path WHERE ID = " & ID
                    cmdSQL2.Parameters.Clear()
                    cmdSQL2.Parameters.AddWithValue("@Name", Name)
                    cmdSQL2.Parameters.AddWithValue("@Path", File)
                    cmdSQL2.ExecuteNonQuery()
                    ' Same folder rule as SafeCreate: the new path's first two folder levels are
                    ' created before the file is moved.
                    If Not Directory.Exists("\" & File.Split("\")(1) & "\" & File.Split("\")(2)) Then
                        Directory.CreateDirectory("\" & File.Split("\")(1) & "\" & File.Split("\")(2))
                    End If
                    ' The file is moved from the old path still held by the reader after the row
                    ' update, so if the move throws, the rollback in the Catch restores the old
                    ' name and path.
                    System.IO.File.Move(drSQL.GetSqlString(2).ToString, File)
                End If
            Loop
            drSQL.Close()
            cnTrans.Commit()

            Return True

        Catch ex As Exception
            If IsNothing(drSQL) = False Then drSQL.Close()
            If IsNothing(cnTrans) = False Then cnTrans.Rollback()
            modMain.LogError(ex, ToString() & ".SafeEdit")
            Return False
        Finally
            If IsNothing(drSQL) = False Then
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If IsNothing(cmdSQL2) = False Then
                cmdSQL2.Dispose()
                cmdSQL2 = Nothing
            End If
            If IsNothing(cmdSQL1) = False Then
                cmdSQL1.Dispose()
                cmdSQL1 = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Removes a safe from the registry and, when DeleteFile is set, deletes File as well; a failed
    ''' file deletion rolls the row deletion back.
    ''' </summary>
    Public Function SafeDelete(ByVal ID As Integer, Optional ByVal DeleteFile As Boolean = False, Optional ByVal File As String = "") As Boolean
        Dim cnTrans As SqlCeTransaction
        Dim cmdSQL As SqlCeCommand

        cnTrans = cnSQL.BeginTransaction()

        cmdSQL = New SqlCeCommand()
        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL
        cmdSQL.Transaction = cnTrans
        cmdSQL.CommandText = "DELETE FROM Safes WHERE ID = " & ID

        Try
            cmdSQL.ExecuteNonQuery()
            If DeleteFile Then System.IO.File.Delete(File)
            cnTrans.Commit()
            Return True
        Catch ex As Exception
            If IsNothing(cnTrans) = False Then
                cnTrans.Rollback()
            End If
            modMain.LogError(ex, ToString() & ".SafeDelete")
            Return False
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns every registered safe ordered by name, as the single table the adapter fills.
    ''' </summary>
    Function SafeGetList() As DataTable
        Dim daSQL As SqlCeDataAdapter
        Dim dsSQL As DataSet

        daSQL = New SqlCeDataAdapter()
        dsSQL = New DataSet("Safes")

        daSQL.SelectCommand = New SqlCeCommand("SELECT * FROM Safes ORDER BY Name", cnSQL)
        daSQL.Fill(dsSQL)
        daSQL.Dispose()
        daSQL = Nothing

        Return dsSQL.Tables(0)
    End Function

    ''' <summary>
    ''' Clears the Active flag on all safes, then sets it on ID, in one transaction so at most one
    ''' safe is active. If ID matches no row, the commit leaves no safe active.
    ''' </summary>
    Public Function SafeSetActive(ByVal ID As Integer) As Boolean
        Dim cnTrans As SqlCeTransaction
        Dim cmdSQL As SqlCeCommand

        cnTrans = cnSQL.BeginTransaction()

        Try
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.Transaction = cnTrans

            cmdSQL.CommandText = "UPDATE Safes SET Active = 0"
            cmdSQL.ExecuteNonQuery()
            cmdSQL.CommandText = "UPDATE Safes SET Active = 1 WHERE ID = " & ID
            cmdSQL.ExecuteNonQuery()

            cnTrans.Commit()
            Return True
        Catch ex As Exception
            If IsNothing(cnTrans) = False Then
                cnTrans.Rollback()
            End If
            Return False
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the active safe's name and fills Path, the encrypted flag and ID through ByRef
    ''' arguments. Ordinals 0 to 3 of Safes are ID, Name, Path and Encrypted.
    ''' </summary>
    Public Function SafeGetActive(Optional ByRef Path As String = "", Optional ByRef Safe As Boolean = False, Optional ByRef ID As Integer = 0) As String
        Dim cmdSQL As SqlCeCommand
        Dim drSQL As SqlCeDataReader
        Dim intActive As Integer = 0
        Dim strReturn As String

        cmdSQL = New SqlCeCommand
        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL
        cmdSQL.CommandText = "SELECT * FROM Safes WHERE Active = 1"

        Try
            drSQL = cmdSQL.ExecuteReader
            ' If several rows are active, the last one read wins.
            Do While drSQL.Read
                Path = drSQL.GetSqlString(2).ToString
                Safe = CBool(drSQL.GetSqlInt32(3).Value)
                strReturn = drSQL.GetString(1)
                intActive = drSQL.GetSqlInt32(0).Value
            Loop
            drSQL.Close()
            'Set default safe---------------------------------------------------------------
            If strReturn = "" Then
                cmdSQL.CommandText = "SELECT * FROM Safes ORDER BY Name ASC"
                drSQL = cmdSQL.ExecuteReader()
                If drSQL.Read Then
                    Path = drSQL.GetSqlString(2).ToString
                    Safe = CBool(drSQL.GetSqlInt32(3).Value)
                    strReturn = drSQL.GetString(1)
                    intActive = drSQL.GetSqlInt32(0).Value
                End If
            End If
            Return strReturn
        Catch ex As SqlCeException
            Return ""
        Finally
            If IsNothing(drSQL) = False Then
                drSQL.Close()
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
            ' The chosen safe is marked active again in Finally, so a safe picked by the fallback
            ' becomes the stored active one; ID stays 0 if nothing was found or a SqlCeException
            ' occurred.
            If intActive <> 0 Then
                Call SafeSetActive(intActive)
            End If
            ID = intActive
        End Try
    End Function

    ''' <summary>
    ''' Returns "True" or "False" from the Encrypted column as Boolean.ToString, and fills Path;
    ''' only the first row is read. SafeClean switches on these exact strings.
    ''' </summary>
    Public Function SafeGetData(ByVal ID As Integer, Optional ByRef Path As String = "") As String
        Dim cmdSQL As SqlCeCommand
        Dim drSQL As SqlCeDataReader
        Dim strReturn As String

        cmdSQL = New SqlCeCommand

        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL
        cmdSQL.CommandText = "SELECT * FROM Safes WHERE ID = " & ID.ToString

        Try
            drSQL = cmdSQL.ExecuteReader
            Do While drSQL.Read
                Path = drSQL.GetSqlString(2).ToString
                Dim boolSafe As Boolean = drSQL.GetSqlInt32(3).Value
                strReturn = boolSafe.ToString
                Exit Do
            Loop
            Return strReturn
        Catch ex As SqlCeException
            Return ""
        Finally
            If IsNothing(drSQL) = False Then
                drSQL.Close()
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Compacts a safe into a .tmp file beside it and swaps that in for the original, reusing the
    ''' password when the safe is encrypted. An unknown ID gives neither "True" nor "False", so the
    ''' method returns False.
    ''' </summary>
    Public Function SafeClean(ByVal ID As Integer, Optional ByVal Pass As String = "", Optional ByRef WrongPass As Boolean = False) As Boolean
        Dim strPath As String
        Dim safeDB As SqlCeEngine

        Dim strEncrypted As String = SafeGetData(ID, strPath)

        Try
            Select Case strEncrypted
                Case "True"
                    safeDB = New SqlCeEngine("Data Source=" & strPath & ";password=" & Pass & ";encrypt database=TRUE")
                    safeDB.Compact("Data Source=" & strPath & ".tmp;password=" & Pass & ";encrypt database=TRUE")
                    safeDB.Dispose()
                Case "False"
                    safeDB = New SqlCeEngine("Data Source=" & strPath)
                    safeDB.Compact("Data Source=" & strPath & ".tmp")
                    safeDB.Dispose()
                Case Else
                    Return False
            End Select
            ' The original is deleted only after Compact has written the .tmp copy, so a failed
            ' compaction leaves the safe untouched.
            File.Delete(strPath)
            File.Move(strPath & ".tmp", strPath)

            Return True
        Catch ex As SqlCeException
            modMain.LogError(ex, ToString() & ".SafeClean")
            ' Native error 28550 is treated as a wrong password: WrongPass is set and, with no
            ' Return on that path, the function returns False by default.
            Select Case ex.NativeError
                Case 28550
                    WrongPass = True
                Case Else
                    WrongPass = False
                    Return False
            End Select
        Finally
            safeDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Re-encrypts the currently open safe under NewPass by compacting it with the new password
    ''' into a .tmp file and swapping it in. The safe is closed first so its file is not held open
    ''' while being compacted, deleted and replaced, then reopened with NewPass.
    ''' </summary>
    Public Function SafePasswordChange(ByVal OldPass As String, ByVal NewPass As String, ByRef WrongPass As Boolean) As Boolean
        Dim safeDB As SqlCeEngine
        Dim strPath As String = modMain.clsSafe.DBPATH

        Try
            'Change Password-----------------------------------------------------------------
            modMain.clsSafe.SafeClose()

            safeDB = New SqlCeEngine("Data Source=" & strPath & ";password=" & OldPass & ";encrypt database=TRUE")
            safeDB.Compact("Data Source=" & strPath & ".tmp;password=" & NewPass & ";encrypt database=TRUE")
            safeDB.Dispose()
            File.Delete(strPath)
            File.Move(strPath & ".tmp", strPath)

            ' The result is whatever SafeOpen reports for the new password. On a SqlCeException
            ' the safe is left closed and the function returns False.
            Return modMain.clsSafe.SafeOpen(NewPass)
        Catch ex As SqlCeException
            modMain.LogError(ex, ToString() & ".SafePasswordChange")
            Select Case ex.NativeError
                Case 28550
                    WrongPass = True
                Case Else
                    WrongPass = False
                    Return False
            End Select
        Finally
            safeDB = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns encryption on (Create True) or off for the currently open safe by compacting it to a
    ''' path with the other extension, then repoints its Safes row inside a transaction.
    ''' </summary>
    Public Function SafePasswordStateChange(ByVal Pass As String, ByVal Create As Boolean, ByRef WrongPass As Boolean) As Boolean
        Dim cmdSQL As SqlCeCommand
        Dim safeDB As SqlCeEngine
        Dim strPath As String = modMain.clsSafe.DBPATH
        Dim intID As Integer = modMain.clsSafe.DBID
        Dim strNewPath As String

        Dim cnTrans As SqlCeTransaction
        cnTrans = cnSQL.BeginTransaction()

        Try
            If Create Then
                ' The new path swaps the unsafe extension for the safe one, or the reverse.
                ' Replace changes every occurrence in the path. If the target already exists, the
                ' method returns before the safe is closed, and ends its transaction first.
                strNewPath = strPath.Replace(strExtensionDatabaseUnSafe, strExtensionDatabaseSafe)
            Else
                strNewPath = strPath.Replace(strExtensionDatabaseSafe, strExtensionDatabaseUnSafe)
            End If
            If File.Exists(strNewPath) Then cnTrans.Rollback() : Return False

            modMain.clsSafe.SafeClose()
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.Transaction = cnTrans
            If Create Then
                ' Encrypting: the source is opened without a password and compacted into the new
                ' path encrypted under Pass.
                safeDB = New SqlCeEngine("Data Source=" & strPath)
                safeDB.Compact("Data Source=" & strNewPath & ";password=" & Pass & ";encrypt database=TRUE")
                safeDB.Dispose()
                ' -1 matches what CInt(True) stores elsewhere, so SafeGetData and SafeGetActive
                ' read the row as encrypted.
                cmdSQL.CommandText = "UPDATE Safes SET Path = @Path, Encrypted = -1 WHERE ID = " & intID
            Else
                ' Decrypting: the source is opened with Pass and compacted with an empty password
                ' and encryption off.
                safeDB = New SqlCeEngine("Data Source=" & strPath & ";password=" & Pass & ";encrypt database=TRUE")
                safeDB.Compact("Data Source=" & strNewPath & ";password=;encrypt database=FALSE")
                safeDB.Dispose()
                cmdSQL.CommandText = "UPDATE Safes SET Path = @Path, Encrypted = 0 WHERE ID = " & intID
            End If
            cmdSQL.Parameters.AddWithValue("@Path", strNewPath)
            ' The registry row is updated and the transaction commits before the original file is
            ' deleted.
            safeDB.Dispose()
            cmdSQL.ExecuteNonQuery()
            cmdSQL.Dispose()
            cnTrans.Commit()
            File.Delete(strPath)

            Return True
        Catch ex As SqlCeException
            ' A wrong password (native error 28550) or any other SqlCeException rolls the row
            ' update back and returns False, leaving the original file in place but the safe
            ' closed.
            If IsNothing(cnTrans) = False Then cnTrans.Rollback()
            modMain.LogError(ex, ToString() & ".SafePasswordStateChange")
            Select Case ex.NativeError
                Case 28550
                    WrongPass = True
                Case Else
                    WrongPass = False
            End Select
            Return False
        Finally
            safeDB = Nothing
            cmdSQL = Nothing
        End Try
    End Function

    'Cards-------------------------------------------------------------------------------

    Public Function CardsGetList() As DataTable
        Dim daSQL As SqlCeDataAdapter
        Dim dsSQL As DataSet

        daSQL = New SqlCeDataAdapter()
        dsSQL = New DataSet("Cards")

        ' Loads all card templates, ordered by name, into the single table the adapter fills.
        daSQL.SelectCommand = New SqlCeCommand("SELECT * FROM Cards ORDER BY Name", cnSQL)
        daSQL.Fill(dsSQL)
        daSQL.Dispose()
        daSQL = Nothing

        Return dsSQL.Tables(0)
    End Function

    ''' <summary>
    ''' Looks a card up by name and, when none matches, fills the same table from the card whose
    ''' name is intLT.getMessage("lblStandard"). If that also finds nothing, Rows(0) throws.
    ''' </summary>
    Public Function CardsGetCard(ByVal Name As String) As DataRow
        Dim daSQL As SqlCeDataAdapter
        Dim dsSQL As DataSet

        daSQL = New SqlCeDataAdapter()
        dsSQL = New DataSet("Card")

        daSQL.SelectCommand = New SqlCeCommand("SELECT * FROM Cards WHERE Name = @Name", cnSQL)
        daSQL.SelectCommand.Parameters.AddWithValue("@Name", Name)
        daSQL.Fill(dsSQL)
        If dsSQL.Tables(0).Rows.Count = 0 Then
            daSQL.SelectCommand = New SqlCeCommand("SELECT * FROM Cards WHERE Name = @Name", cnSQL)
            daSQL.SelectCommand.Parameters.AddWithValue("@Name", intLT.getMessage("lblStandard"))
            daSQL.Fill(dsSQL)
        End If
        daSQL.Dispose()
        daSQL = Nothing

        Return dsSQL.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' Returns a card's Icon value, falling back to the lblStandard card when ExecuteScalar finds
    ''' no row for Name; the query then runs a second time with the new parameter value. Any
    ''' exception returns "".
    ''' </summary>
    Public Function CardsGetIcon(ByVal Name As String) As String
        Dim cmdSQL As SqlCeCommand

        cmdSQL = New SqlCeCommand()
        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL

        Try
            cmdSQL.CommandText = "SELECT Icon FROM Cards WHERE Name = @Name"
            cmdSQL.Parameters.AddWithValue("@Name", Name)
            If IsNothing(cmdSQL.ExecuteScalar) Then
                cmdSQL.Parameters("@Name").Value = intLT.getMessage("lblStandard")
            End If
            Return cmdSQL.ExecuteScalar.ToString
        Catch ex As Exception
            Return ""
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Duplicates a card under its name plus the localized lblCopy label in parentheses. FieldCount
    ''' sets how many FieldNN/TypeNN columns are copied: FieldCount 3 copies Field00 to Field02 and
    ''' Type00 to Type02.
    ''' </summary>
    Public Function CardCopyCard(ByVal Name As String) As Boolean
        Dim CardDR As DataRow = CardsGetCard(Name)

        Dim strNames(CInt(CardDR("FieldCount")) - 1) As String
        Dim intTypes(CInt(CardDR("FieldCount")) - 1) As Integer

        For i As Integer = 0 To CInt(CardDR("FieldCount")) - 1
            strNames(i) = CardDR("Field" & i.ToString.PadLeft(2, "0")).ToString
            intTypes(i) = CardDR("Type" & i.ToString.PadLeft(2, "0"))
        Next

        Return CardsAddCard(Name & " (" & intLT.getMessage("lblCopy") & ")", CardDR("Icon"), strNames, intTypes)
    End Function

    ''' <summary>
    ''' Builds one INSERT whose column list matches the length of Names; field names go in as
    ''' parameters, types are inlined as integers, and Types must be at least as long as Names.
    ''' </summary>
    Public Function CardsAddCard(ByVal Name As String, ByVal Icon As String, ByVal Names() As String, ByVal Types() As Integer) As Boolean
        Dim cmdSQL As SqlCeCommand

        cmdSQL = New SqlCeCommand()
        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL

        Try
            Dim intFields As Integer = Names.Length
            Dim strSQL As String = "INSERT INTO Cards ( Name, Icon, FieldCount"
            For i As Integer = 0 To intFields - 1
                ' For two names the finished statement is INSERT INTO Cards ( Name, Icon,
                ' FieldCount, Field00, Type00, Field01, Type01 ) VALUES ( @Name, @Icon, 2,
                ' @Field00, t0, @Field01, t1 ), with t0 and t1 taken from Types.
                strSQL &= ", Field" & i.ToString.PadLeft(2, "0") & ", Type" & i.ToString.PadLeft(2, "0")
            Next
            strSQL &= " ) VALUES ( @Name, @Icon, " & intFields
            cmdSQL.Parameters.AddWithValue("@Name", Name)
            cmdSQL.Parameters.AddWithValue("@Icon", Icon)

            For i As Integer = 0 To intFields - 1
                strSQL &= ", @Field" & i.ToString.PadLeft(2, "0") & ", " & Types(i)
                cmdSQL.Parameters.AddWithValue("@Field" & i.ToString.PadLeft(2, "0"), Names(i))
            Next
            strSQL &= ")"

            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Rewrites a card's name, icon and fields in place, identified by OldName, then renames the
    ''' card in the open safe's items and categories when the name changed.
    ''' </summary>
    Public Function CardsEditCard(ByVal OldName As String, ByVal OldFieldCount As Integer, ByVal NewName As String, ByVal Icon As String, ByVal Names() As String, ByVal Types() As Integer) As Boolean
        Dim cmdSQL As SqlCeCommand

        cmdSQL = New SqlCeCommand()
        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL

        Try
            Dim intFields As Integer = Names.Length
            Dim strSQL As String = "UPDATE Cards SET Name = @NewName, Icon = @Icon, FieldCount = " & intFields
            cmdSQL.Parameters.AddWithValue("@NewName", NewName)
            cmdSQL.Parameters.AddWithValue("@Icon", Icon)
            For i As Integer = 0 To intFields - 1
                strSQL &= ", Field" & i.ToString.PadLeft(2, "0") & " = @Field" & i.ToString.PadLeft(2, "0") & ", Type" & i.ToString.PadLeft(2, "0") & " = " & Types(i)
                cmdSQL.Parameters.AddWithValue("@Field" & i.ToString.PadLeft(2, "0"), Names(i))
            Next
            ' When the card shrinks, the leftover slots are blanked: with OldFieldCount 5 and
            ' three names, Field03 and Field04 are set to '' and Type03 and Type04 to 0.
            If intFields < OldFieldCount Then
                For i As Integer = intFields To OldFieldCount - 1
                    strSQL &= ", Field" & i.ToString.PadLeft(2, "0") & " = '', Type" & i.ToString.PadLeft(2, "0") & " = 0"
                Next
            End If
            strSQL &= " WHERE Name = @OldName"
            cmdSQL.Parameters.AddWithValue("@OldName", OldName)
            cmdSQL.CommandText = strSQL
            cmdSQL.ExecuteNonQuery()
            ' Renames are pushed to the open safe only after the Cards update succeeds; these
            ' calls are not part of any transaction on cnSQL.
            If NewName <> OldName Then
                modMain.clsSafe.ItemChangeCard(OldName, NewName)
                modMain.clsSafe.CategoryChangeCard(OldName, NewName)
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Deletes the card row by name only; items or categories in a safe that refer to it are not
    ''' touched here.
    ''' </summary>
    Public Function CardsDeleteCard(ByVal Name As String) As Boolean
        Dim cmdSQL As SqlCeCommand

        cmdSQL = New SqlCeCommand()
        cmdSQL.CommandType = CommandType.Text
        cmdSQL.Connection = cnSQL

        cmdSQL.CommandText = "DELETE FROM Cards WHERE Name = @Name"
        cmdSQL.Parameters.AddWithValue("@Name", Name)
        Try
            cmdSQL.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
        End Try
    End Function

#Region " Settings Backup and Restore "
    ''' <summary>
    ''' Extracts every entry of the zip beside FileName (FileName plus strExtensionZIP) into the
    ''' application's icons folder; a missing zip is skipped and errors are only logged.
    ''' </summary>
    Private Sub CardImportIcons(ByVal FileName As String)
        Dim FileBase As Resco.IO.ZipArchive
        Try
            If System.IO.File.Exists(FileName & strExtensionZIP) Then
                FileBase = New Resco.IO.ZipArchive(FileName & strExtensionZIP, Resco.IO.ZipArchiveMode.Open, IO.FileShare.Read)
                FileBase.Extract("\", strAppPath & "\icons\", Nothing)
                FileBase.Close()
            End If
        Catch ex As Exception
            If Not FileBase Is Nothing Then FileBase.Close()
            modMain.LogError(ex, ToString() & ".CardImportIcons")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the whole icons folder to the zip beside FileName, opening an existing archive or
    ''' creating a new one; errors are only logged and do not fail the caller.
    ''' </summary>
    Private Sub CardExportIcons(ByVal FileName As String)
        Dim FileBase As Resco.IO.ZipArchive
        Try
            If System.IO.File.Exists(FileName & strExtensionZIP) Then
                FileBase = New Resco.IO.ZipArchive(FileName & strExtensionZIP, Resco.IO.ZipArchiveMode.Open, IO.FileShare.ReadWrite)
            Else
                FileBase = New Resco.IO.ZipArchive(FileName & strExtensionZIP, Resco.IO.ZipArchiveMode.Create, IO.FileShare.ReadWrite)
            End If
            FileBase.Add(strAppPath & "\icons\", "\", True, Nothing)
            FileBase.Close()
        Catch ex As Exception
            If Not FileBase Is Nothing Then FileBase.Close()
            modMain.LogError(ex, ToString() & ".CardExportIcons")
        End Try
    End Sub

    ''' <summary>
    ''' The connection is closed and released before copying so the database file can be read as a
    ''' plain file. File.Copy is called without overwrite, so an existing target makes the backup
    ''' fail; ReConnect runs in Finally whatever the outcome.
    ''' </summary>
    Public Function SettingsBackUp(ByVal FileName As String) As Boolean
        cnSQL.Close()
        cnSQL.Dispose()
        cnSQL = Nothing
        Try
            System.IO.File.Copy(strConfigPath, FileName)
            CardExportIcons(FileName)

            Return True
        Catch ex As Exception
            modMain.LogError(ex, ToString() & ".SettingsBackUp")

            Return False
        Finally
            ReConnect()
        End Try
    End Function

    ''' <summary>
    ''' Keeps the current settings file as .bak, overwrites it with the backup and imports the icons
    ''' saved beside it; on any failure the .bak copy is put back. The connection is rebuilt in
    ''' Finally on the restored or original file.
    ''' </summary>
    Public Function SettingsRestore(ByVal FileName As String) As Boolean
        cnSQL.Close()
        cnSQL.Dispose()
        cnSQL = Nothing
        Try
            System.IO.File.Copy(strConfigPath, strConfigPath & ".bak", True)
            System.IO.File.Copy(FileName, strConfigPath, True)
            CardImportIcons(FileName)
            System.IO.File.Delete(strConfigPath & ".bak")

            Return True
        Catch ex As Exception
            modMain.LogError(ex, ToString() & ".SettingsRestore")
            System.IO.File.Copy(strConfigPath & ".bak", strConfigPath, True)

            Return False
        Finally
            ReConnect()
        End Try
    End Function
#End Region

#Region " Card Backup and Restore "
    ''' <summary>
    ''' Imports cards from an XML file in one transaction, then their icons from the zip beside it.
    ''' Each row of the first table gives Name, Icon and then one column per field holding
    ''' "type|name", so "3|PIN" becomes Type 3 and field name "PIN".
    ''' </summary>
    Public Function CardImport(ByVal File As String) As Boolean
        Dim dsXML As New DataSet
        Dim cmdSQL As SqlCeCommand
        Dim cnTrans As SqlCeTransaction

        FILEOPERATION = True

        Try
            dsXML.ReadXml(File)

            cnTrans = cnSQL.BeginTransaction()
            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.Transaction = cnTrans

            Dim ddrCards As DataRow

            For Each ddrCards In dsXML.Tables(0).Rows
                cmdSQL.Parameters.Clear()
                cmdSQL.CommandText = _
                    "INSERT INTO Cards (Name, Icon, " & _
                    "Field00, Type00, Field01, Type01, Field02, Type02, " & _
                    "Field03, Type03, Field04, Type04, Field05, Type05, " & _
                    "Field06, Type06, Field07, Type07, Field08, Type08, " & _
                    "Field09, Type09, Field10, Type10, Field11, Type11, " & _
                    "Field12, Type12, Field13, Type13, Field14, Type14, " & _
                    "Field15, Type15, Field16, Type16, Field17, Type17, " & _
                    "Field18, Type18, Field19, Type19, " & _
                    "FieldCount) " & _
                    "VALUES (@Name, @Icon, "
                cmdSQL.Parameters.AddWithValue("@Name", ddrCards("Name").ToString)
                cmdSQL.Parameters.AddWithValue("@Icon", ddrCards("Icon").ToString)

                Dim intCount As Integer = 0

                ' Fields are filled in column order from index 2; parameter names use the raw
                ' column index, so the first field pair is @Field2 and @Type2 and still lands in
                ' Field00 and Type00. Empty cells add '', 0 without being counted.
                For i As Integer = 2 To ddrCards.Table.Columns.Count - 1
                    If ddrCards(i).ToString <> "" Then
                        cmdSQL.CommandText = cmdSQL.CommandText & "@Field" & i & ", @Type" & i & ", "
                        cmdSQL.Parameters.AddWithValue("@Field" & i, ddrCards(i).ToString.Split("|")(1))
                        cmdSQL.Parameters.AddWithValue("@Type" & i, CInt(ddrCards(i).ToString.Split("|")(0)))
                        intCount += 1
                    Else
                        cmdSQL.CommandText &= "'', 0, "
                    End If
                Next

                ' Pads the value list to twenty pairs: with columns Name, Icon and two fields,
                ' Count is 4, the first loop adds two pairs and this loop adds eighteen, from 2 to
                ' 19.
                For i As Integer = ddrCards.Table.Columns.Count - 2 To 19
                    cmdSQL.CommandText &= "'', 0, "
                Next

                cmdSQL.CommandText &= intCount & ")"

                Try
                    cmdSQL.ExecuteNonQuery()
                Catch ex As SqlCeException
                    ' Native error 25016 is skipped so the import goes on with the next card; any
                    ' other database error rolls back every card inserted so far.
                    Select Case ex.NativeError
                        Case 25016
                        Case Else
                            cnTrans.Rollback()
                            Return False
                    End Select
                End Try
            Next
            cnTrans.Commit()

            Return True
        Catch ex As Exception
            If IsNothing(cnTrans) = False Then
                cnTrans.Rollback()
            End If
            modMain.LogError(ex, ToString() & ".CardImport")
            Return False
        Finally
            dsXML = Nothing
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
            ' Reads the function's own return value, so icons are imported only after the card
            ' rows were committed.
            If CardImport = True Then
                Call CardImportIcons(File)
            End If
            FILEOPERATION = False
        End Try
    End Function

    ''' <summary>
    ''' Writes every card whose Standard flag is not 1 to an XML file in the format CardImport
    ''' reads, then adds the icons to the zip beside it. Any existing file is deleted first, and a
    ''' partial file is deleted again on failure.
    ''' </summary>
    Public Function CardExport(ByVal File As String) As Boolean
        Dim strXML As New System.Text.StringBuilder
        Dim cmdSQL As SqlCeCommand
        Dim drSQL As SqlCeDataReader
        Dim xmlFile As System.IO.StreamWriter

        If System.IO.File.Exists(File) Then System.IO.File.Delete(File)

        FILEOPERATION = True

        Try
            strXML.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
            strXML.Append(ControlChars.NewLine)
            strXML.Append("<myCodesCards>")
            strXML.Append(ControlChars.NewLine)

            cmdSQL = New SqlCeCommand()
            cmdSQL.CommandType = CommandType.Text
            cmdSQL.Connection = cnSQL
            cmdSQL.CommandText = "SELECT * FROM Cards WHERE Standard != 1"

            drSQL = cmdSQL.ExecuteReader

            Do While drSQL.Read
                With drSQL
                    strXML.Append(" <Card>")
                    strXML.Append(ControlChars.NewLine)
                    strXML.Append("     <Name>" & modMain.XMLEscape(.Item("Name").ToString) & "</Name>")
                    strXML.Append(ControlChars.NewLine)
                    strXML.Append("     <Icon>" & modMain.XMLEscape(.Item("Icon").ToString) & "</Icon>")
                    strXML.Append(ControlChars.NewLine)

                    For i As Integer = 0 To 19
                        ' Only non-empty fields are written, each as its type, a bar and the
                        ' escaped field name inside a FieldNN element, e.g. 3|PIN for Type 3 and
                        ' field PIN.
                        If .Item("Field" & i.ToString.PadLeft(2, "0")).ToString <> "" Then
                            strXML.Append("     <Field" & i.ToString.PadLeft(2, "0") & ">" & .Item("Type" & i.ToString.PadLeft(2, "0")).ToString & "|" & modMain.XMLEscape(.Item("Field" & i.ToString.PadLeft(2, "0")).ToString) & "</Field" & i.ToString.PadLeft(2, "0") & ">")
                            strXML.Append(ControlChars.NewLine)
                        End If
                    Next
                    strXML.Append(" </Card>")
                    strXML.Append(ControlChars.NewLine)
                End With
            Loop
            drSQL.Close()

            strXML.Append("</myCodesCards>")

            ' The whole document is built in memory first, so the file is only opened once every
            ' card has been read.
            xmlFile = New System.IO.StreamWriter(File) 'opens the xmlFile
            xmlFile.Write(strXML) 'writes the xml file
            xmlFile.Close() 'closes the xmlFile
            Return True
        Catch ex As Exception
            If IsNothing(xmlFile) = False Then xmlFile.Close()
            If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
            modMain.LogError(ex, ToString() & ".CardExport")
            Return False
        Finally
            If IsNothing(drSQL) = False Then
                drSQL.Dispose()
                drSQL = Nothing
            End If
            If IsNothing(cmdSQL) = False Then
                cmdSQL.Dispose()
                cmdSQL = Nothing
            End If
            ' Icons are added only when the XML was written successfully, because this reads the
            ' return value already set by Return True.
            If CardExport = True Then
                CardExportIcons(File)
            End If
            FILEOPERATION = False
        End Try
    End Function
#End Region
End Class
