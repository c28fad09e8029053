' Stands in for System.Data.SqlServerCe (SQL Server Compact, the embedded database of the device).
' The work is handed on to SQLite through Mono.Data.Sqlite, which is dllmapped to SQLCipher, so a
' database with a password is an encrypted SQLite file and one without is a plain SQLite file.
' The SQL Server CE SQL of the callers runs unchanged from their side: only what SQLite does not
' take as it is gets translated (IDENTITY columns, GETDATE()). Values come back with the types
' SQL Server CE gives (Int32 for int, DateTime for datetime, String for nvarchar/ntext, Byte() for
' image). Only the members the program calls are here.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

#Region "SqlCeException"

    ''' <summary>
    ''' The error of the database engine. NativeError holds the SQL Server CE error number the
    ''' callers test: 25028 wrong password on Open, 28550 wrong password on Compact, 25016 duplicate
    ''' key.
    ''' </summary>
    Public Class SqlCeException
        Inherits Exception

        Friend Const ERR_DUPLICATEKEY As Integer = 25016
        Friend Const ERR_WRONGPASSWORD As Integer = 25028
        Friend Const ERR_FILENOTFOUND As Integer = 25046
        Friend Const ERR_FILEEXISTS As Integer = 25114
        Friend Const ERR_COMPACTPASSWORD As Integer = 28550

        Private iNativeError As Integer

        Friend Sub New(ByVal Message As String, ByVal NativeError As Integer, Optional ByVal Inner As Exception = Nothing)
            MyBase.New(Message, Inner)
            iNativeError = NativeError
        End Sub

        Public ReadOnly Property NativeError() As Integer
            Get
                Return iNativeError
            End Get
        End Property

        ''' <summary>
        ''' Turns an SQLite error into the SqlCeException SQL Server CE raises for it. A database
        ''' that cannot be read (wrong or missing key) gives iWrongPassError.
        ''' </summary>
        Friend Shared Function FromSqlite(ByVal ex As SqliteException, Optional ByVal iWrongPassError As Integer = ERR_WRONGPASSWORD) As SqlCeException
            Select Case ex.ErrorCode
                Case SQLiteErrorCode.NotADatabase
                    Return New SqlCeException("The specified password does not match the database password.", iWrongPassError, ex)
                Case SQLiteErrorCode.Constraint
                    If ex.Message.IndexOf("UNIQUE", StringComparison.OrdinalIgnoreCase) >= 0 OrElse _
                       ex.Message.IndexOf("PRIMARY KEY", StringComparison.OrdinalIgnoreCase) >= 0 OrElse _
                       ex.Message.IndexOf("not unique", StringComparison.OrdinalIgnoreCase) >= 0 Then
                        Return New SqlCeException("A duplicate value cannot be inserted into a unique index.", ERR_DUPLICATEKEY, ex)
                    End If
            End Select
            Return New SqlCeException(ex.Message, CInt(ex.ErrorCode), ex)
        End Function

    End Class

#End Region

#Region "Connection string and SQL translation"

    ''' <summary>
    ''' The parts of an SQL Server CE connection string: Data Source, password, encrypt database
    ''' (keys in any case).
    ''' </summary>
    Friend Class SqlCeConnectionInfo

        Public strDataSource As String = ""
        Public strPassword As String = ""
        Public boolEncrypt As Boolean = True

        Public Sub New(ByVal ConnectionString As String)
            If ConnectionString Is Nothing Then Exit Sub
            For Each strPart As String In ConnectionString.Split(";"c)
                Dim iEq As Integer = strPart.IndexOf("="c)
                If iEq < 0 Then Continue For
                Dim strKey As String = strPart.Substring(0, iEq).Trim.ToLowerInvariant
                Dim strValue As String = strPart.Substring(iEq + 1).Trim
                Select Case strKey
                    Case "data source"
                        strDataSource = strValue
                    Case "password"
                        strPassword = strValue
                    Case "encrypt database"
                        ' Only an explicit FALSE turns encryption off.
                        boolEncrypt = (strValue.ToUpperInvariant <> "FALSE")
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The key of the SQLite file: the password, or "" (a plain file) when there is none or
        ''' encryption is switched off.
        ''' </summary>
        Public ReadOnly Property Key() As String
            Get
                If boolEncrypt Then Return strPassword
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The file path for the native SQLite library: Windows CE backslashes become the local
        ''' separator (MONO_IOMAP does not reach native code).
        ''' </summary>
        Public ReadOnly Property FilePath() As String
            Get
                If Path.DirectorySeparatorChar = "\"c Then Return strDataSource
                Return strDataSource.Replace("\"c, Path.DirectorySeparatorChar)
            End Get
        End Property

        ''' <summary>
        ''' Opens an SQLite connection to the file with the key and checks the key by reading (with
        ''' SQLCipher a wrong key fails only at the first read).
        ''' </summary>
        Public Function OpenSqlite(ByVal iWrongPassError As Integer) As SqliteConnection
            If Not File.Exists(FilePath) Then
                Throw New SqlCeException("The database file cannot be found. [ " & strDataSource & " ]", SqlCeException.ERR_FILENOTFOUND)
            End If
            Dim cnLite As New SqliteConnection("Data Source=" & FilePath)
            Try
                If Key <> "" Then cnLite.SetPassword(Key)
                cnLite.Open()
                Using cmdCheck As New SqliteCommand("SELECT count(*) FROM sqlite_master", cnLite)
                    cmdCheck.ExecuteScalar()
                End Using
                Return cnLite
            Catch ex As SqliteException
                cnLite.Dispose()
                Throw SqlCeException.FromSqlite(ex, iWrongPassError)
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Translates SQL Server CE SQL into SQL that SQLite takes. Text inside string literals is left
    ''' alone.
    ''' </summary>
    Friend Class SqlCeTranslator

        ''' <summary>The table a CREATE TABLE with an IDENTITY column made, "" if none.</summary>
        Public strIdentityTable As String = ""
        Public strIdentityColumn As String = ""
        Public iIdentitySeed As Long = 1

        ''' <summary>
        ''' Returns the SQLite text of strSQL. Positional ? placeholders become @__p0, @__p1, ... so
        ''' they can be bound by name; iPositional counts them.
        ''' </summary>
        Public Function Translate(ByVal strSQL As String, ByRef iPositional As Integer) As String
            Dim sbOut As New StringBuilder
            Dim sbCode As New StringBuilder
            Dim i As Integer = 0
            iPositional = 0
            Do While i < strSQL.Length
                If strSQL(i) = "'"c Then
                    ' A literal runs to the next single quote that is not doubled.
                    sbOut.Append(TranslateCode(sbCode.ToString, iPositional))
                    sbCode.Length = 0
                    Dim iEnd As Integer = i + 1
                    Do While iEnd < strSQL.Length
                        If strSQL(iEnd) = "'"c Then
                            If iEnd + 1 < strSQL.Length AndAlso strSQL(iEnd + 1) = "'"c Then
                                iEnd += 2
                                Continue Do
                            End If
                            Exit Do
                        End If
                        iEnd += 1
                    Loop
                    iEnd = Math.Min(iEnd, strSQL.Length - 1)
                    sbOut.Append(strSQL, i, iEnd - i + 1)
                    i = iEnd + 1
                Else
                    sbCode.Append(strSQL(i))
                    i += 1
                End If
            Loop
            sbOut.Append(TranslateCode(sbCode.ToString, iPositional))
            Return sbOut.ToString
        End Function

        Private Function TranslateCode(ByVal strCode As String, ByRef iPositional As Integer) As String
            If strCode = "" Then Return strCode

            ' CREATE TABLE T ( ... ): remember the table for an IDENTITY column.
            Dim mTable As Match = Regex.Match(strCode, "^\s*CREATE\s+TABLE\s+\[?(\w+)\]?", RegexOptions.IgnoreCase)
            If mTable.Success Then strIdentityTable = mTable.Groups(1).Value

            ' col int IDENTITY(seed,step) [PRIMARY KEY] -> INTEGER PRIMARY KEY AUTOINCREMENT; the seed
            ' is applied after the table exists (see SqlCeCommand.ApplyIdentitySeed).
            Dim mIdentity As Match = Regex.Match(strCode, "\[?(\w+)\]?\s+(?:int|integer|bigint)\s+IDENTITY\s*\(\s*(-?\d+)\s*,\s*(-?\d+)\s*\)(\s+PRIMARY\s+KEY)?", RegexOptions.IgnoreCase)
            If mIdentity.Success Then
                strIdentityColumn = mIdentity.Groups(1).Value
                iIdentitySeed = CLng(mIdentity.Groups(2).Value)
                strCode = strCode.Substring(0, mIdentity.Index) & _
                          strIdentityColumn & " INTEGER PRIMARY KEY AUTOINCREMENT" & _
                          strCode.Substring(mIdentity.Index + mIdentity.Length)
            ElseIf mTable.Success Then
                strIdentityTable = ""
            End If

            ' GETDATE() is the local time; as a column default it needs parentheses in SQLite.
            strCode = Regex.Replace(strCode, "DEFAULT\s+GETDATE\s*\(\s*\)", "DEFAULT (datetime('now','localtime'))", RegexOptions.IgnoreCase)
            strCode = Regex.Replace(strCode, "GETDATE\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)

            ' Positional parameters get names (the callers send no TOP n).
            If strCode.IndexOf("?"c) >= 0 Then
                Dim sbNamed As New StringBuilder
                For Each c As Char In strCode
                    If c = "?"c Then
                        sbNamed.Append("@__p" & iPositional.ToString(CultureInfo.InvariantCulture))
                        iPositional += 1
                    Else
                        sbNamed.Append(c)
                    End If
                Next
                strCode = sbNamed.ToString
            End If
            Return strCode
        End Function

    End Class

#End Region

#Region "SqlCeEngine"

    ''' <summary>
    ''' Creates and compacts database files.
    ''' </summary>
    Public Class SqlCeEngine
        Implements IDisposable

        Private ciSource As SqlCeConnectionInfo

        Public Sub New(ByVal ConnectionString As String)
            ciSource = New SqlCeConnectionInfo(ConnectionString)
        End Sub

        ''' <summary>
        ''' Creates the empty database file; fails when the file exists.
        ''' </summary>
        Public Sub CreateDatabase()
            If File.Exists(ciSource.FilePath) Then
                Throw New SqlCeException("File already exists. [ " & ciSource.strDataSource & " ]", SqlCeException.ERR_FILEEXISTS)
            End If
            Try
                Using cnLite As New SqliteConnection("Data Source=" & ciSource.FilePath)
                    If ciSource.Key <> "" Then cnLite.SetPassword(ciSource.Key)
                    cnLite.Open()
                    ' SQLite writes the file (and its encrypted header) only with a first change.
                    Using cmdInit As New SqliteCommand("PRAGMA user_version = 1", cnLite)
                        cmdInit.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As SqliteException
                Throw SqlCeException.FromSqlite(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes a compacted copy of the database to the destination of DestConnectionString,
        ''' keyed with its password (plain when it has none or encrypt database=FALSE). Without a
        ''' Data Source the database is compacted in place. The source password must be right.
        ''' </summary>
        Public Sub Compact(ByVal DestConnectionString As String)
            Dim ciDest As New SqlCeConnectionInfo(DestConnectionString)
            Dim boolInPlace As Boolean = (ciDest.strDataSource = "")
            Dim strDestPath As String
            If boolInPlace Then
                strDestPath = ciSource.FilePath & ".compact"
                If File.Exists(strDestPath) Then File.Delete(strDestPath)
            Else
                strDestPath = ciDest.FilePath
                If File.Exists(strDestPath) Then
                    Throw New SqlCeException("File already exists. [ " & ciDest.strDataSource & " ]", SqlCeException.ERR_FILEEXISTS)
                End If
            End If

            Dim cnLite As SqliteConnection = ciSource.OpenSqlite(SqlCeException.ERR_COMPACTPASSWORD)
            Try
                Using cmdExport As New SqliteCommand(cnLite)
                    cmdExport.CommandText = "ATTACH DATABASE '" & strDestPath.Replace("'", "''") & "' AS compactdest KEY '" & ciDest.Key.Replace("'", "''") & "'"
                    cmdExport.ExecuteNonQuery()
                    cmdExport.CommandText = "SELECT sqlcipher_export('compactdest')"
                    cmdExport.ExecuteNonQuery()
                    cmdExport.CommandText = "DETACH DATABASE compactdest"
                    cmdExport.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                If File.Exists(strDestPath) Then File.Delete(strDestPath)
                Throw SqlCeException.FromSqlite(ex, SqlCeException.ERR_COMPACTPASSWORD)
            Finally
                cnLite.Dispose()
            End Try

            If boolInPlace Then
                File.Delete(ciSource.FilePath)
                File.Move(strDestPath, ciSource.FilePath)
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

#End Region

#Region "SqlCeConnection"

    ''' <summary>
    ''' A connection to one database file; a password opens an encrypted file.
    ''' </summary>
    Public Class SqlCeConnection
        Implements IDisposable

        Private ciInfo As SqlCeConnectionInfo
        Private cnLite As SqliteConnection
        Private csState As ConnectionState = ConnectionState.Closed

        Public Event StateChange As StateChangeEventHandler

        Public Sub New(ByVal ConnectionString As String)
            ciInfo = New SqlCeConnectionInfo(ConnectionString)
        End Sub

        Public ReadOnly Property State() As ConnectionState
            Get
                Return csState
            End Get
        End Property

        ''' <summary>The open SQLite connection the commands run on.</summary>
        Friend ReadOnly Property Lite() As SqliteConnection
            Get
                If csState <> ConnectionState.Open Then
                    Throw New InvalidOperationException("The connection is not open.")
                End If
                Return cnLite
            End Get
        End Property

        ''' <summary>
        ''' Opens the file; a wrong or missing password raises NativeError 25028.
        ''' </summary>
        Public Sub Open()
            If csState = ConnectionState.Open Then
                Throw New InvalidOperationException("The connection is already open.")
            End If
            cnLite = ciInfo.OpenSqlite(SqlCeException.ERR_WRONGPASSWORD)
            SetState(ConnectionState.Open)
        End Sub

        Public Sub Close()
            If csState = ConnectionState.Closed Then Exit Sub
            cnLite.Dispose()
            cnLite = Nothing
            SetState(ConnectionState.Closed)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function BeginTransaction() As SqlCeTransaction
            Try
                Return New SqlCeTransaction(Lite.BeginTransaction())
            Catch ex As SqliteException
                Throw SqlCeException.FromSqlite(ex)
            End Try
        End Function

        Public Function CreateCommand() As SqlCeCommand
            Dim cmdNew As New SqlCeCommand
            cmdNew.Connection = Me
            Return cmdNew
        End Function

        Private Sub SetState(ByVal NewState As ConnectionState)
            Dim csOld As ConnectionState = csState
            csState = NewState
            RaiseEvent StateChange(Me, New StateChangeEventArgs(csOld, NewState))
        End Sub

    End Class

#End Region

#Region "SqlCeTransaction"

    Public Class SqlCeTransaction

        Private trLite As SqliteTransaction

        Friend Sub New(ByVal Transaction As SqliteTransaction)
            trLite = Transaction
        End Sub

        Public Sub Commit()
            Try
                trLite.Commit()
            Catch ex As SqliteException
                Throw SqlCeException.FromSqlite(ex)
            End Try
        End Sub

        Public Sub Rollback()
            Try
                trLite.Rollback()
            Catch ex As SqliteException
                Throw SqlCeException.FromSqlite(ex)
            End Try
        End Sub

    End Class

#End Region

#Region "SqlCeParameter"

    Public Class SqlCeParameter

        Private strName As String
        Private sdtType As SqlDbType
        Private objValue As Object

        Friend Sub New(ByVal ParameterName As String, ByVal Value As Object)
            strName = ParameterName
            objValue = Value
        End Sub

        Friend Sub New(ByVal ParameterName As String, ByVal DbType As SqlDbType)
            strName = ParameterName
            sdtType = DbType
        End Sub

        Friend ReadOnly Property ParameterName() As String
            Get
                Return strName
            End Get
        End Property

        Public Property Value() As Object
            Get
                Return objValue
            End Get
            Set(ByVal value As Object)
                objValue = value
            End Set
        End Property

        ''' <summary>
        ''' The value as it goes to SQLite, converted to the parameter's SqlDbType if one was given.
        ''' </summary>
        Friend Function LiteValue() As Object
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return DBNull.Value
            ' The callers give a type only for image (byte) parameters.
            If sdtType = SqlDbType.Image Then Return CType(objValue, Byte())
            Return objValue
        End Function

    End Class

    Public Class SqlCeParameterCollection

        Private lstParams As New List(Of SqlCeParameter)

        Public Function Add(ByVal ParameterName As String, ByVal DbType As SqlDbType) As SqlCeParameter
            Dim prmNew As New SqlCeParameter(ParameterName, DbType)
            lstParams.Add(prmNew)
            Return prmNew
        End Function

        Public Function AddWithValue(ByVal ParameterName As String, ByVal Value As Object) As SqlCeParameter
            Dim prmNew As New SqlCeParameter(ParameterName, Value)
            lstParams.Add(prmNew)
            Return prmNew
        End Function

        Public Sub Clear()
            lstParams.Clear()
        End Sub

        Default Public ReadOnly Property Item(ByVal ParameterName As String) As SqlCeParameter
            Get
                For Each prm As SqlCeParameter In lstParams
                    If String.Equals(prm.ParameterName, ParameterName, StringComparison.OrdinalIgnoreCase) Then Return prm
                Next
                Throw New IndexOutOfRangeException("The parameter " & ParameterName & " is not in the collection.")
            End Get
        End Property

        Friend ReadOnly Property List() As List(Of SqlCeParameter)
            Get
                Return lstParams
            End Get
        End Property

    End Class

#End Region

#Region "SqlCeCommand"

    Public Class SqlCeCommand
        Implements IDisposable

        Private cnConnection As SqlCeConnection
        Private strCommandText As String = ""
        Private ctType As CommandType = CommandType.Text
        Private trTransaction As SqlCeTransaction
        Private pcParameters As New SqlCeParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As SqlCeConnection)
            strCommandText = CommandText
            cnConnection = Connection
        End Sub

        Public Property Connection() As SqlCeConnection
            Get
                Return cnConnection
            End Get
            Set(ByVal value As SqlCeConnection)
                cnConnection = value
            End Set
        End Property

        Public Property CommandText() As String
            Get
                Return strCommandText
            End Get
            Set(ByVal value As String)
                strCommandText = value
            End Set
        End Property

        Public Property CommandType() As CommandType
            Get
                Return ctType
            End Get
            Set(ByVal value As CommandType)
                ctType = value
            End Set
        End Property

        ''' <summary>
        ''' SQLite has one transaction per connection: every command of the connection runs in it.
        ''' </summary>
        Public Property Transaction() As SqlCeTransaction
            Get
                Return trTransaction
            End Get
            Set(ByVal value As SqlCeTransaction)
                trTransaction = value
            End Set
        End Property

        Public ReadOnly Property Parameters() As SqlCeParameterCollection
            Get
                Return pcParameters
            End Get
        End Property

        Public Sub Prepare()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Dim trTranslator As New SqlCeTranslator
            Try
                Using cmdLite As SqliteCommand = BuildCommand(trTranslator)
                    Dim iRows As Integer = cmdLite.ExecuteNonQuery()
                    If trTranslator.strIdentityTable <> "" AndAlso trTranslator.strIdentityColumn <> "" Then
                        ApplyIdentitySeed(trTranslator)
                    End If
                    Return iRows
                End Using
            Catch ex As SqliteException
                Throw SqlCeException.FromSqlite(ex)
            End Try
        End Function

        ''' <summary>
        ''' The first column of the first row, Nothing when no row matches.
        ''' </summary>
        Public Function ExecuteScalar() As Object
            Dim drResult As SqlCeDataReader = ExecuteReader()
            If drResult.Read() Then Return drResult.GetValue(0)
            Return Nothing
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            Dim trTranslator As New SqlCeTranslator
            Try
                Using cmdLite As SqliteCommand = BuildCommand(trTranslator)
                    Using drLite As SqliteDataReader = cmdLite.ExecuteReader()
                        Return New SqlCeDataReader(drLite)
                    End Using
                End Using
            Catch ex As SqliteException
                Throw SqlCeException.FromSqlite(ex)
            End Try
        End Function

        Public Function ExecuteReader(ByVal Behavior As CommandBehavior) As SqlCeDataReader
            Return ExecuteReader()
        End Function

        ''' <summary>
        ''' The SQLite command with the translated text and the bound parameters.
        ''' </summary>
        Private Function BuildCommand(ByVal trTranslator As SqlCeTranslator) As SqliteCommand
            If cnConnection Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Dim iPositional As Integer
            Dim cmdLite As New SqliteCommand(trTranslator.Translate(strCommandText, iPositional), cnConnection.Lite)
            Dim iIndex As Integer = 0
            For Each prm As SqlCeParameter In pcParameters.List
                If iIndex < iPositional Then
                    ' The parameters of a text with ? placeholders are taken in their order.
                    cmdLite.Parameters.Add(New SqliteParameter("@__p" & iIndex.ToString(CultureInfo.InvariantCulture), prm.LiteValue))
                Else
                    Dim strName As String = prm.ParameterName
                    If Not strName.StartsWith("@") Then strName = "@" & strName
                    cmdLite.Parameters.Add(New SqliteParameter(strName, prm.LiteValue))
                End If
                iIndex += 1
            Next
            Return cmdLite
        End Function

        ''' <summary>
        ''' Makes the IDENTITY column of a new table start at its seed (step 1): a seed above 1 is
        ''' set in sqlite_sequence; a seed below 1 gets a trigger that moves each new ID down by
        ''' 1 - seed (AUTOINCREMENT itself never starts below 1).
        ''' </summary>
        Private Sub ApplyIdentitySeed(ByVal trTranslator As SqlCeTranslator)
            Dim strTable As String = trTranslator.strIdentityTable
            Dim strColumn As String = trTranslator.strIdentityColumn
            Dim iSeed As Long = trTranslator.iIdentitySeed
            If iSeed = 1 Then Exit Sub
            Using cmdSeed As New SqliteCommand(cnConnection.Lite)
                If iSeed > 1 Then
                    cmdSeed.CommandText = "INSERT INTO sqlite_sequence (name, seq) VALUES (@Table, @Seq)"
                    cmdSeed.Parameters.Add(New SqliteParameter("@Table", strTable))
                    cmdSeed.Parameters.Add(New SqliteParameter("@Seq", iSeed - 1))
                Else
                    cmdSeed.CommandText = "CREATE TRIGGER [" & strTable & "_IdentitySeed] AFTER INSERT ON [" & strTable & "] " & _
                        "BEGIN UPDATE [" & strTable & "] SET [" & strColumn & "] = NEW.[" & strColumn & "] - " & (1 - iSeed).ToString(CultureInfo.InvariantCulture) & _
                        " WHERE [" & strColumn & "] = NEW.[" & strColumn & "]; END"
                End If
                cmdSeed.ExecuteNonQuery()
            End Using
        End Sub

    End Class

#End Region

#Region "SqlCeDataReader"

    ''' <summary>
    ''' The rows of a query, read at once, so that other commands may run on the connection while
    ''' the reader is open. Values have the types SQL Server CE gives for the declared column types.
    ''' </summary>
    Public Class SqlCeDataReader
        Implements IDisposable

        Private saNames() As String
        Private taTypes() As Type
        Private lstRows As New List(Of Object())
        Private iRow As Integer = -1
        Private boolClosed As Boolean

        Friend Sub New(ByVal drLite As SqliteDataReader)
            Dim iCount As Integer = drLite.FieldCount
            ReDim saNames(iCount - 1)
            ReDim taTypes(iCount - 1)
            For i As Integer = 0 To iCount - 1
                saNames(i) = drLite.GetName(i)
                taTypes(i) = CeType(drLite.GetDataTypeName(i))
            Next
            Do While drLite.Read()
                Dim oaRow(iCount - 1) As Object
                For i As Integer = 0 To iCount - 1
                    oaRow(i) = CeValue(drLite.GetValue(i), taTypes(i))
                Next
                lstRows.Add(oaRow)
            Loop
            ' Columns without a declared type (expressions) take the type of their first value.
            For i As Integer = 0 To iCount - 1
                If taTypes(i) Is Nothing Then
                    For Each oaRow As Object() In lstRows
                        If Not IsDBNull(oaRow(i)) Then
                            taTypes(i) = oaRow(i).GetType
                            Exit For
                        End If
                    Next
                    If taTypes(i) Is Nothing Then taTypes(i) = GetType(Object)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The .NET type SQL Server CE gives for a declared column type; Nothing when undeclared.
        ''' </summary>
        Private Shared Function CeType(ByVal DeclaredType As String) As Type
            If DeclaredType Is Nothing Then Return Nothing
            Dim strType As String = DeclaredType.ToLowerInvariant.Trim
            Dim iParen As Integer = strType.IndexOf("("c)
            If iParen >= 0 Then strType = strType.Substring(0, iParen).Trim
            Select Case strType
                Case "int", "integer"
                    Return GetType(Integer)
                Case "datetime"
                    Return GetType(DateTime)
                Case "image"
                    Return GetType(Byte())
                Case "nvarchar", "ntext"
                    Return GetType(String)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Converts an SQLite value to the SQL Server CE type of its column. An undeclared integer
        ''' (e.g. COUNT(*)) comes back as Int32 as in SQL Server CE.
        ''' </summary>
        Private Shared Function CeValue(ByVal Value As Object, ByVal CeType As Type) As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            If CeType Is Nothing Then
                If TypeOf Value Is Long AndAlso CLng(Value) >= Integer.MinValue AndAlso CLng(Value) <= Integer.MaxValue Then
                    Return CInt(Value)
                End If
                Return Value
            End If
            If CeType Is GetType(DateTime) Then
                If TypeOf Value Is DateTime Then Return Value
                Return DateTime.Parse(Convert.ToString(Value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
            End If
            If CeType Is GetType(Byte()) Then
                If TypeOf Value Is Byte() Then Return Value
                Return Encoding.UTF8.GetBytes(Convert.ToString(Value, CultureInfo.InvariantCulture))
            End If
            If CeType Is GetType(String) Then
                If TypeOf Value Is Byte() Then Return Encoding.UTF8.GetString(CType(Value, Byte()))
                Return Convert.ToString(Value, CultureInfo.InvariantCulture)
            End If
            Return Convert.ChangeType(Value, CeType, CultureInfo.InvariantCulture)
        End Function

        Friend ReadOnly Property FieldCount() As Integer
            Get
                Return saNames.Length
            End Get
        End Property

        Friend Function GetName(ByVal i As Integer) As String
            Return saNames(i)
        End Function

        Friend Function GetFieldType(ByVal i As Integer) As Type
            Return taTypes(i)
        End Function

        Public Function Read() As Boolean
            If boolClosed Then Throw New InvalidOperationException("The reader is closed.")
            If iRow < lstRows.Count Then iRow += 1
            Return iRow < lstRows.Count
        End Function

        Public Sub Close()
            boolClosed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function GetValue(ByVal i As Integer) As Object
            If boolClosed OrElse iRow < 0 OrElse iRow >= lstRows.Count Then
                Throw New InvalidOperationException("No data exists for the row/column.")
            End If
            Return lstRows(iRow)(i)
        End Function

        Public Function GetString(ByVal i As Integer) As String
            Return CType(GetValue(i), String)
        End Function

        Public Function GetInt32(ByVal i As Integer) As Integer
            Return CType(GetValue(i), Integer)
        End Function

        Public Function GetSqlString(ByVal i As Integer) As SqlTypes.SqlString
            Dim objValue As Object = GetValue(i)
            If IsDBNull(objValue) Then Return SqlTypes.SqlString.Null
            Return New SqlTypes.SqlString(CType(objValue, String))
        End Function

        Public Function GetSqlInt32(ByVal i As Integer) As SqlTypes.SqlInt32
            Dim objValue As Object = GetValue(i)
            If IsDBNull(objValue) Then Return SqlTypes.SqlInt32.Null
            Return New SqlTypes.SqlInt32(CType(objValue, Integer))
        End Function

        Public Function GetSqlDateTime(ByVal i As Integer) As SqlTypes.SqlDateTime
            Dim objValue As Object = GetValue(i)
            If IsDBNull(objValue) Then Return SqlTypes.SqlDateTime.Null
            Return New SqlTypes.SqlDateTime(CType(objValue, DateTime))
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                For i As Integer = 0 To saNames.Length - 1
                    If String.Equals(saNames(i), Name, StringComparison.OrdinalIgnoreCase) Then Return GetValue(i)
                Next
                Throw New IndexOutOfRangeException(Name)
            End Get
        End Property

    End Class

#End Region

#Region "SqlCeDataAdapter"

    ''' <summary>
    ''' Fills a DataSet from its SelectCommand: a table named "Table" with typed columns; a second
    ''' Fill adds its rows to that table.
    ''' </summary>
    Public Class SqlCeDataAdapter
        Implements IDisposable

        Private cmdSelect As SqlCeCommand

        Public Sub New()
        End Sub

        Public Property SelectCommand() As SqlCeCommand
            Get
                Return cmdSelect
            End Get
            Set(ByVal value As SqlCeCommand)
                cmdSelect = value
            End Set
        End Property

        Public Function Fill(ByVal DataSet As DataSet) As Integer
            Dim drResult As SqlCeDataReader = cmdSelect.ExecuteReader()
            Dim dtTable As DataTable
            If DataSet.Tables.Contains("Table") Then
                dtTable = DataSet.Tables("Table")
            Else
                dtTable = DataSet.Tables.Add("Table")
            End If
            For i As Integer = 0 To drResult.FieldCount - 1
                If Not dtTable.Columns.Contains(drResult.GetName(i)) Then
                    dtTable.Columns.Add(drResult.GetName(i), drResult.GetFieldType(i))
                End If
            Next
            Dim iCount As Integer = 0
            Do While drResult.Read()
                Dim drNew As DataRow = dtTable.NewRow
                For i As Integer = 0 To drResult.FieldCount - 1
                    drNew(drResult.GetName(i)) = drResult.GetValue(i)
                Next
                dtTable.Rows.Add(drNew)
                iCount += 1
            Loop
            drResult.Close()
            dtTable.AcceptChanges()
            Return iCount
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

#End Region

End Namespace
