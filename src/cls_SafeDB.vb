' Wraps one SQL Server Compact connection to the database file at DBPATH and provides reads and
' writes on the Category, Item and FileStore tables, plus import and export handed to cls_ImEx.
' The connection is opened either plainly with SafeOpen(), which attaches ConStateChanged to the
' connection's state changes, or encrypted with SafeOpen(Password), which sets SAFE and attaches
' no handler. SafeLock closes the connection and sets LOCKED, and SafeUnLock reopens it with a
' password. Every data method runs on the shared cnSQL, so a connection must be open first. The
' methods that move file bytes, and the import/export methods, set clsSettings.FILEOPERATION to
' True while they run and reset it in Finally.
Imports System.Data.SqlServerCe
Imports System.Data.SqlTypes
Imports System.Data.Common
Imports System.IO

Public Class cls_SafeDB

    ''' <summary>
    ''' The one connection used by every data method. It is Nothing before the first SafeOpen and
    ''' after SafeClose or Dispose, and CONNECTIONSTATUS reads its State, so that property needs a
    ''' connection object to exist.
    ''' </summary>
    Private cnSQL As SqlCeConnection

    Public Enum IMPORTTYPE
        MYCODESLITE
    End Enum
    Public Enum EXPORTTYPE
        XML
        TEXT
    End Enum
    ''' <summary>
    ''' The numeric value is what gets written into FileStore.Type: FileAddNote concatenates the
    ''' enum into the SQL, and Visual Basic turns it into its number, so NOTE is stored as 1 and
    ''' WAVE as 2.
    ''' </summary>
    Public Enum FILETYPE
        NOTE = 1
        WAVE
    End Enum
    ''' <summary>
    ''' Set only by the constructor. Nothing else in this class reads it.
    ''' </summary>
    Private _DBID As Integer
    Public ReadOnly Property DBID() As Integer
        Get
            Return Me._DBID
        End Get
    End Property
    Private _DBPATH As String = ""
    Public Property DBPATH() As String
        Get
            Return Me._DBPATH
        End Get
        Set(ByVal Value As String)
            Me._DBPATH = Value
        End Set
    End Property
    ''' <summary>
    ''' True after an encrypted open and False after a plain open. ConStateChanged checks it,
    ''' together with CLOSED, to decide whether a dropped connection is reopened.
    ''' </summary>
    Private _SAFE As Boolean = False
    Public Property SAFE() As Boolean
        Get
            Return Me._SAFE
        End Get
        Set(ByVal value As Boolean)
            Me._SAFE = value
        End Set
    End Property
    Public ReadOnly Property CONNECTIONSTATUS() As System.Data.ConnectionState
        Get
            Return cnSQL.State
        End Get
    End Property
    ''' <summary>
    ''' Set by a successful SafeLock and cleared by a successful SafeUnLock. No data method checks
    ''' it.
    ''' </summary>
    Private _LOCKED As Boolean = False
    Public ReadOnly Property LOCKED() As Boolean
        Get
            Return Me._LOCKED
        End Get
    End Property
    Private _CLOSED As Boolean = True
    Private ReadOnly Property CLOSED() As Boolean
        Get
            Return Me._CLOSED
        End Get
    End Property

    ''' <summary>
    ''' Only records the path and the ID. No connection exists until one of the SafeOpen overloads
    ''' is called.
    ''' </summary>
    Sub New(ByVal DataBasePath As String, ByVal ID As Integer)
        Me._DBPATH = DataBasePath
        Me._DBID = ID
    End Sub

    ''' <summary>
    ''' Calling this when no connection was ever opened does nothing. Afterwards cnSQL is Nothing,
    ''' so SafeOpen must run again before any data call.
    ''' </summary>
    Public Sub Dispose()
        If Not cnSQL Is Nothing Then
            If cnSQL.State = ConnectionState.Open Then cnSQL.Close()
            RemoveHandler cnSQL.StateChange, AddressOf ConStateChanged
            cnSQL.Dispose()
            cnSQL = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The connection string carries only the data source, so this suits a database file without a
    ''' password. Only SqlCeException is caught, logged and turned into False; any other exception
    ''' reaches the caller.
    ''' </summary>
    Public Function SafeOpen() As Boolean
        Try
            cnSQL = New SqlCeConnection("Data Source=" & Me.DBPATH)
            cnSQL.Open()
            Me._SAFE = False
            ' The handler is attached after Open, so the opening itself does not reach
            ' ConStateChanged. Later closes of this connection do reach it.
            AddHandler cnSQL.StateChange, AddressOf ConStateChanged
            Return True
        Catch ex As SqlCeException
            LogError(ex, Me.ToString & ".SafeOpen")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' CONNECTIONSTATUS dereferences cnSQL, so this needs a connection object to exist. It reopens
    ''' through the plain SafeOpen() overload, which rebuilds the connection without a password.
    ''' </summary>
    Public Sub SafeReOpen()
        If Me.CONNECTIONSTATUS = ConnectionState.Closed Then
            SafeOpen()
        End If
    End Sub

    ''' <summary>
    ''' It calls SafeOpen() again only when three things hold: SAFE is False, CLOSED is False, and
    ''' the connection has just reached Closed. Any exception from that reopen is logged here rather
    ''' than raised inside the event.
    ''' </summary>
    Private Sub ConStateChanged(ByVal sender As Object, ByVal args As StateChangeEventArgs)
        If Not Me.SAFE And Not Me.CLOSED Then
            If args.CurrentState = ConnectionState.Closed Then
                Try
                    SafeOpen()
                Catch ex As Exception
                    LogError(ex, Me.ToString & ".ConStateChanged")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' It opens the file with the given password and database encryption enabled, and sets SAFE. No
    ''' StateChange handler is attached, so a connection opened this way is never reopened by
    ''' ConStateChanged. A failure returns False.
    ''' </summary>
    Public Function SafeOpen(ByVal Password As String) As Boolean
        Try
            cnSQL = New SqlCeConnection("Data Source=" & Me.DBPATH & ";password=" & Password & ";encrypt database=TRUE")
            cnSQL.Open()
            Me._SAFE = True
            Return True
        Catch ex As SqlCeException
            ' Errors with native code 25028 return False without writing to the log. Every other
            ' SqlCeException is logged first.
            If ex.NativeError <> 25028 Then
                LogError(ex, Me.ToString & ".SafeOpen_Safe")
            End If
            Return False
        End Try
    End Function

    Public Function SafeClose() As Boolean
        Try
            If Not cnSQL Is Nothing Then
                ' The handler is detached before Close. Otherwise the close would reach
                ' ConStateChanged, which may reopen a plain connection.
                RemoveHandler cnSQL.StateChange, AddressOf ConStateChanged
                cnSQL.Close()
                cnSQL.Dispose()
                cnSQL = Nothing
            End If
            ' Also returns True when no connection existed. Only SqlCeException turns into False.
            Return True
        Catch ex As SqlCeException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The function falls through to its default False when already locked or when SafeClose fails.
    ''' For example, two calls in a row return True and then False, and LOCKED stays True.
    ''' </summary>
    Public Function SafeLock() As Boolean
        If _LOCKED = False Then
            If SafeClose() Then
                _LOCKED = True
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' LOCKED is not checked first, so this also works as a plain password open. On a failed open
    ''' the function returns its default False and LOCKED keeps its value.
    ''' </summary>
    Public Function SafeUnLock(ByVal Password As String) As Boolean
        If SafeOpen(Password) Then
            _LOCKED = False
            Return True
        End If
    End Function
    ''' <summary>
    ''' This reopens the existing connection object as it stands, without building a new connection
    ''' string, and only logs a failure.
    ''' </summary>
    Private Sub ConReOpen()
        If cnSQL.State <> ConnectionState.Open Then
            Try
                cnSQL.Open()
            Catch ex As Exception
                LogError(ex, Me.ToString & ".ConReOpen")
            End Try
        End If
    End Sub
#Region "Store Category"
    Public Function CategoryAdd(ByVal Name As String, ByVal Description As String, ByVal DefaultCard As String) As Boolean
        ' The command is created before the Try and disposed in Finally, whatever the outcome.
        Dim SQL As New SqlCeCommand

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With

        Try
            With SQL
                ' Each text value has its single quotes doubled so it stays inside its SQL
                ' literal. For example, O'Brien becomes 'O''Brien'. A Nothing argument throws
                ' inside the Try and gives False.
                .CommandText = "INSERT INTO Category ( Name, Description, CardDefault ) VALUES ( '" & _
                                Name.Replace("'", "''") & "', '" & _
                                Description.Replace("'", "''") & "', '" & _
                                DefaultCard.Replace("'", "''") & "' )"
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    Public Function CategoryEdit(ByVal ID As Integer, ByVal Name As String, ByVal Description As String, ByVal DefaultCard As String) As Boolean
        Dim SQL As New SqlCeCommand

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With

        Try
            With SQL
                ' TimeStamp is refreshed by the database. ExecuteNonQuery's row count is not
                ' checked, so an ID that matches no row still returns True.
                .CommandText = "UPDATE Category SET TimeStamp = GETDATE(), Name = '" & Name.Replace("'", "''") & "', Description = '" & Description.Replace("'", "''") & "', " & _
                               "CardDefault = '" & DefaultCard.Replace("'", "''") & "' WHERE ID = " & ID.ToString
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' There is no Try, so a query failure reaches the caller. The result is the first and only
    ''' table the adapter fills.
    ''' </summary>
    Public Function CategoryList() As DataTable
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("Category")
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM Category ORDER BY Name", cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing

        Return DS.Tables(0)
    End Function
    ''' <summary>
    ''' All five columns are added without a type, so they are String columns. Icon does not come
    ''' from the table: it is computed per row from CardDefault.
    ''' </summary>
    Public Function CategoryListFull() As DataTable

        Dim SQL As New SqlCeCommand
        Dim DRead As SqlCeDataReader
        Dim DTable As New DataTable("Categories")

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With
        Dim DRow As DataRow
        With DTable.Columns
            .Add("ID")
            .Add("Name")
            .Add("Description")
            .Add("CardDefault")
            .Add("Icon")
        End With

        Try
            SQL.CommandText = "SELECT * FROM Category ORDER BY Name"
            DRead = SQL.ExecuteReader()

            Do While DRead.Read
                DRow = DTable.NewRow
                DRow("ID") = DRead("ID")
                DRow("Name") = DRead("Name")
                DRow("Description") = DRead("Description")
                DRow("CardDefault") = DRead("CardDefault")
                ' A DBNull CardDefault cannot be converted to String and throws. The Catch below
                ' then returns the rows read up to that point.
                DRow("Icon") = clsSettings.CardsGetIcon(CType(DRead("CardDefault"), String))
                DTable.Rows.Add(DRow)
            Loop
            Return DTable
        Catch ex As Exception
            ' A failure partway through the read returns a partial table, not an exception. A
            ' caller cannot tell a short list from a failed one.
            Return DTable
        Finally
            If Not DRead Is Nothing Then
                DRead.Dispose()
                DRead = Nothing
            End If
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' The caller must pass an existing ID. For an unknown ID the filled table is empty, and
    ''' Rows(0) throws to the caller.
    ''' </summary>
    Public Function CategoryLoad(ByVal ID As Integer) As DataRow
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("Category")
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM Category WHERE ID = " & ID.ToString, cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing

        Return DS.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' BeginTransaction sits outside the Try, so a connection that is not open throws to the caller
    ''' instead of returning False.
    ''' </summary>
    Public Function CategorySetActive(ByVal ID As Integer) As Boolean
        Dim TRANS As SqlCeTransaction = cnSQL.BeginTransaction
        Dim SQL As SqlCeCommand
        Try
            SQL = New SqlCeCommand
            With SQL
                .CommandType = CommandType.Text
                .Connection = cnSQL
                .Transaction = TRANS
                ' Clearing every row first and then marking one row keeps at most one active
                ' category. For example, with ID 3 every row is set to 0 and then row 3 to 1. An
                ' ID that matches no row leaves none active. A rollback restores the earlier
                ' active row.
                .CommandText = "UPDATE Category SET Active = 0"
                .ExecuteNonQuery()
                .CommandText = "UPDATE Category SET Active = 1 WHERE ID = " & ID
                .ExecuteNonQuery()
            End With
            TRANS.Commit()
            Return True
        Catch ex As Exception
            If Not TRANS Is Nothing Then TRANS.Rollback()
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' It reads columns by position from SELECT *, so it depends on ID being the first column (read
    ''' as an integer) and Name the second. When no row is active, or on a SqlCeException, it
    ''' returns 0 and leaves Name unchanged.
    ''' </summary>
    Public Function CategoryGetActive(ByRef Name As String) As Integer
        Dim SQL As New SqlCeCommand
        Dim DRead As SqlCeDataReader
        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
            .CommandText = "SELECT * FROM Category WHERE Active = 1"
            Try
                DRead = .ExecuteReader
                If DRead.Read Then
                    Name = DRead.GetString(1)
                    Return DRead.GetSqlInt32(0).Value
                Else
                    Return 0
                End If
            Catch ex As SqlCeException
                Return 0
            Finally
                If Not DRead Is Nothing Then
                    DRead.Dispose()
                    DRead = Nothing
                End If
                If Not SQL Is Nothing Then
                    SQL.Dispose()
                    SQL = Nothing
                End If
            End Try
        End With
    End Function
    ''' <summary>
    ''' NewCategory is an Integer, so its Nothing default is 0. A call with DeleteItems set to False
    ''' and no NewCategory moves the items to category 0.
    ''' </summary>
    Public Function CategoryDelete(ByVal ID As Integer, Optional ByVal DeleteItems As Boolean = True, Optional ByVal NewCategory As Integer = Nothing) As Boolean
        Dim TRANS As SqlCeTransaction = cnSQL.BeginTransaction
        Dim SQL As SqlCeCommand
        Try
            SQL = New SqlCeCommand
            With SQL
                .CommandType = CommandType.Text
                .Connection = cnSQL
                .Transaction = TRANS
                If DeleteItems Then
                    .CommandText = "DELETE FROM Item WHERE Category = " & ID
                    .ExecuteNonQuery()
                Else
                    .CommandText = "UPDATE Item SET Category = " & NewCategory.ToString & " WHERE Category = " & ID
                    .ExecuteNonQuery()
                End If
                ' The category row is deleted last, inside the same transaction as the item
                ' change. A failure at any step rolls back both, and items are never left deleted
                ' or moved without the category delete.
                .CommandText = "DELETE FROM Category WHERE ID = " & ID.ToString
                .ExecuteNonQuery()
            End With
            TRANS.Commit()
            Return True
        Catch ex As Exception
            If Not TRANS Is Nothing Then TRANS.Rollback()
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    Public Function CategoryChangeCard(ByVal OldCard As String, ByVal NewCard As String) As Boolean
        Dim SQL As New SqlCeCommand
        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With
        Try
            With SQL
                ' This is an exact-match rename across all categories. It changes CardDefault only
                ' and leaves the category TimeStamp as it was.
                .CommandText = "UPDATE Category SET CardDefault = '" & NewCard.Replace("'", "''") & "' WHERE CardDefault = '" & OldCard.Replace("'", "''") & "'"
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
#End Region
#Region "STORE Item"
    ''' <summary>
    ''' Array position becomes the column name. Three values give Field00, Field01 and Field02, so
    ''' the statement becomes INSERT INTO Item ( Category, Card, Field00, Field01, Field02 ) VALUES
    ''' ( 5, 'x', 'a', 'b', 'c' ). A Nothing array throws inside the Try and returns False.
    ''' </summary>
    Public Function ItemAdd(ByVal Category As Integer, ByVal Card As String, ByVal Values() As String) As Boolean
        Dim SQL As New SqlCeCommand

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With
        Try
            Dim SQLColumn As String = "INSERT INTO Item ( Category, Card"
            Dim I, J As Integer
            For I = 0 To Values.Length - 1
                SQLColumn &= ", Field" & I.ToString.PadLeft(2, "0")
            Next
            SQLColumn &= " ) VALUES ( " & Category & ", '" & Card.Replace("'", "''") & "'"
            For J = 0 To Values.Length - 1
                ' In Visual Basic a string compared with Nothing also matches "", so both become
                ' "". The replacement is written into the caller's array, because arrays are
                ' passed by reference even when the parameter is ByVal.
                If Values(J) = Nothing Then Values(J) = ""
                SQLColumn &= ", '" & Values(J).Replace("'", "''") & "'"
            Next
            SQLColumn &= " )"

            With SQL
                .CommandText = SQLColumn
                .ExecuteNonQuery()
            End With

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    Public Function ItemEdit(ByVal ID As Integer, ByVal Category As Integer, ByVal Card As String, ByVal Values() As String) As Boolean
        Dim SQL As New SqlCeCommand

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With
        Try
            ' Only Field columns for indexes present in Values are assigned. Any Field column past
            ' the array's length keeps its stored value.
            Dim SQLColumn As String = "UPDATE Item SET TimeStamp = GETDATE(), Category = " & Category.ToString & ", Card = '" & Card.Replace("'", "''") & "' "
            Dim I As Integer
            For I = 0 To Values.Length - 1
                If Values(I) = Nothing Then Values(I) = ""
                SQLColumn &= ", Field" & I.ToString.PadLeft(2, "0") & " = '" & Values(I).Replace("'", "''") & "' "
            Next
            SQLColumn &= " WHERE ID = " & ID.ToString
            With SQL
                .CommandText = SQLColumn
                .ExecuteNonQuery()
            End With

            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Every item in the category gets the new card, and their TimeStamp is refreshed.
    ''' </summary>
    Public Function ItemChangeCard(ByVal Category As Integer, ByVal Card As String) As Boolean
        Dim SQL As New SqlCeCommand

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With
        Try
            With SQL
                .CommandText = "UPDATE Item SET TimeStamp = GETDATE(), Card = '" & Card.Replace("'", "''") & "' WHERE Category = " & Category.ToString
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' This overload renames a card across all categories by exact match. Unlike the category-based
    ''' overload, it leaves TimeStamp untouched.
    ''' </summary>
    Public Function ItemChangeCard(ByVal OldCard As String, ByVal NewCard As String) As Boolean
        Dim SQL As New SqlCeCommand

        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
        End With
        Try
            With SQL
                .CommandText = "UPDATE Item SET Card = '" & NewCard.Replace("'", "''") & "' WHERE Card = '" & OldCard.Replace("'", "''") & "'"
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    Public Function ItemList(ByVal Category As Integer) As DataTable
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("Items")
        ' Rows come back sorted by the first field. A failure is not caught and reaches the
        ' caller.
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM Item WHERE Category = " & Category.ToString & " ORDER BY Field00", cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing
        Return DS.Tables(0)
    End Function

    ''' <summary>
    ''' ExecuteScalar returns an Object, which is converted implicitly to the Integer result. Any
    ''' exception gives 0, which cannot be told apart from an empty category.
    ''' </summary>
    Public Function ItemCount(ByVal Category As Integer) As Integer
        Dim SQL As New SqlCeCommand
        With SQL
            .CommandType = CommandType.Text
            .Connection = cnSQL
            .CommandText = "SELECT COUNT(*) FROM Item WHERE Category = " & Category.ToString
            Try
                Return .ExecuteScalar
            Catch ex As Exception
                Return 0
            Finally
                If Not SQL Is Nothing Then
                    SQL.Dispose()
                    SQL = Nothing
                End If
            End Try
        End With
    End Function

    ''' <summary>
    ''' The count comes from loading every Item row into a DataSet and counting the rows, so the
    ''' whole table is read to get this number.
    ''' </summary>
    Public Function ItemCount() As Integer

        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("Items")
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM Item", cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing
        Return DS.Tables(0).Rows.Count()
    End Function
    ''' <summary>
    ''' The caller must pass an existing ID. An unknown ID makes Rows(0) throw to the caller.
    ''' </summary>
    Public Function ItemLoad(ByVal ID As Integer) As DataRow
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("Item")
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM Item WHERE ID = " & ID.ToString, cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing

        Return DS.Tables(0).Rows(0)
    End Function
    Public Function ItemDelete(ByVal ID As Integer) As Boolean
        Dim SQL As SqlCeCommand

        Try
            SQL = New SqlCeCommand
            With SQL
                .CommandType = CommandType.Text
                .Connection = cnSQL
                ' A missing ID deletes nothing and still returns True.
                .CommandText = "DELETE FROM Item WHERE ID = " & ID
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
#End Region
#Region "Store FILE"

    Public Function FileCount() As Integer
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("Files")
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM FileStore", cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing
        ' The result is assigned through the function name, not with Return. A query failure
        ' reaches the caller.
        FileCount = DS.Tables(0).Rows.Count()
    End Function
    Public Function FileList() As DataTable
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("FileStore")
        ' FileData is left out of the column list, so listing files does not load any stored
        ' content.
        DA.SelectCommand = New SqlCeCommand("SELECT ID, Name, Description, Path, Type, CheckOut FROM FileStore ORDER BY Name", cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing
        Return DS.Tables(0)
    End Function

    Public Function FileLoad(ByVal ID As Integer) As DataRow
        Dim DA As New SqlCeDataAdapter
        Dim DS As New DataSet("File")
        ' SELECT * includes FileData, so the returned row carries the stored bytes. An unknown ID
        ' makes Rows(0) throw.
        DA.SelectCommand = New SqlCeCommand("SELECT * FROM FileStore WHERE ID = " & ID.ToString, cnSQL)
        DA.Fill(DS)
        DA.Dispose()
        DA = Nothing

        Return DS.Tables(0).Rows(0)
    End Function

    ''' <summary>
    ''' The whole file is read into memory and stored as one Image parameter. Path is saved with the
    ''' row, and FileCheckOut later writes the copy back there. The Type column is not set here.
    ''' </summary>
    Public Function FileAddFile(ByVal Name As String, ByVal Description As String, ByVal Path As String, ByVal Delete As Boolean) As Boolean
        Dim SQL As SqlCeCommand
        Dim OK As Boolean
        Dim cReadBinary As BinaryReader
        Dim cFileStream As FileStream
        clsSettings.FILEOPERATION = True
        Try
            cFileStream = New FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            cReadBinary = New IO.BinaryReader(cFileStream)
            SQL = cnSQL.CreateCommand
            With SQL
                ' The text values are inlined with their quotes doubled. The bytes go through the
                ' positional ? placeholder, which SQL Server Compact binds to the Image parameter
                ' added next.
                .CommandText = "INSERT INTO FileStore ( Name, Description, Path, FileData ) VALUES ( '" & _
                                                    Name.Replace("'", "''") & "', '" & _
                                                    Description.Replace("'", "''") & "', '" & _
                                                    Path.Replace("'", "''") & "', ? )"
                ' ReadBytes takes an Integer count, so the Long length is converted. A file longer
                ' than Integer.MaxValue bytes overflows here, and the function logs the error and
                ' returns False.
                .Parameters.Add("@0", SqlDbType.Image).Value = cReadBinary.ReadBytes(cFileStream.Length)
                .Prepare()
                .ExecuteNonQuery()
            End With
            OK = True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileAddFile")
            OK = False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
            If Not cReadBinary Is Nothing Then cReadBinary.Close()
            If Not cFileStream Is Nothing Then cFileStream.Close()
            ' The readers are closed before this point, so the source file is no longer held open
            ' when it is deleted. It is removed only when the insert succeeded and Delete was
            ' requested.
            If OK AndAlso Delete Then System.IO.File.Delete(Path)
            clsSettings.FILEOPERATION = False
        End Try
        Return OK
    End Function
    ''' <summary>
    ''' Only the name and description change. FileData, Path and CheckOut are left untouched.
    ''' </summary>
    Public Function FileEditFile(ByVal ID As Integer, ByVal Name As String, ByVal Description As String) As Boolean
        Dim SQL As SqlCeCommand = cnSQL.CreateCommand
        Try
            With SQL
                .CommandText = "Update FileStore SET TimeStamp = GETDATE(), Name = '" & _
                Name.Replace("'", "''") & "', Description = '" & _
                Description.Replace("'", "''") & "' WHERE ID = " & ID.ToString
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Only the stored path changes. No file on disk is moved, and a later check-out writes to the
    ''' new path.
    ''' </summary>
    Public Function FileEditPath(ByVal ID As Integer, ByVal NewPath As String) As Boolean
        Dim SQL As SqlCeCommand = cnSQL.CreateCommand
        Try
            SQL.CommandText = "Update FileStore SET TimeStamp = GETDATE(), Path = '" & NewPath.Replace("'", "''") & "' WHERE ID = " & ID.ToString
            SQL.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' The caller's MemoryStream is closed in Finally on success and on failure alike, so it cannot
    ''' be reused after this call. A Nothing stream throws at ToArray, and the error is logged
    ''' before False is returned.
    ''' </summary>
    Public Function FileAddNote(ByVal Name As String, ByVal Description As String, ByVal Type As FILETYPE, ByVal Data As IO.MemoryStream) As Boolean
        Dim SQL As SqlCeCommand
        clsSettings.FILEOPERATION = True
        Try
            SQL = cnSQL.CreateCommand
            With SQL
                .CommandText = "INSERT INTO FileStore ( Name, Description, Type, FileData ) VALUES ( '" & _
                                                    Name.Replace("'", "''") & "', '" & _
                                                    Description.Replace("'", "''") & "', " & _
                                                    Type & ", ? )"
                .Parameters.Add("@0", SqlDbType.Image).Value = Data.ToArray
                .Prepare()
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileAddNote")
            Return False
        Finally
            If Not Data Is Nothing Then Data.Close()
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
            clsSettings.FILEOPERATION = False
        End Try
    End Function
    ''' <summary>
    ''' This replaces the stored bytes as well as the name and description. The caller's stream is
    ''' closed in Finally just as in FileAddNote.
    ''' </summary>
    Public Function FileEditNote(ByVal ID As Integer, ByVal Name As String, ByVal Description As String, ByVal Data As IO.MemoryStream) As Boolean
        Dim SQL As SqlCeCommand
        clsSettings.FILEOPERATION = True
        Try
            SQL = cnSQL.CreateCommand
            With SQL
                .CommandText = "UPDATE FileStore SET TimeStamp = GETDATE(), Name = '" & _
                    Name.Replace("'", "''") & "', Description = '" & _
                    Description.Replace("'", "''") & "', FileData = ? WHERE ID = " & ID.ToString
                .Parameters.Add("@0", SqlDbType.Image).Value = Data.ToArray
                .Prepare()
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileEditNote")
            Return False
        Finally
            If Not Data Is Nothing Then Data.Close()
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
            clsSettings.FILEOPERATION = False
        End Try
    End Function
    ''' <summary>
    ''' The stored bytes are written to the stored Path, and CheckOut is set to 1. An ID that
    ''' matches no row leaves the loop unentered and still returns True.
    ''' </summary>
    Public Function FileCheckOut(ByVal ID As Integer) As Boolean
        Dim SQL As New SqlCeCommand
        Dim DRead As SqlCeDataReader
        Dim cdata() As Byte

        clsSettings.FILEOPERATION = True
        Try

            With SQL
                .Connection = cnSQL
                .CommandText = "SELECT Path, FileData, CheckOut FROM FileStore Where ID = " & ID.ToString

                DRead = .ExecuteReader(CommandBehavior.SingleResult)

                Do While DRead.Read
                    ' A DBNull FileData cannot be cast to Byte(). The failure is logged and the
                    ' function returns False.
                    cdata = CType(DRead.GetValue(1), Byte())
                    Dim FilePath As String = DRead.GetString(0)
                    Dim fs As FileStream
                    Dim bw As BinaryWriter
                    ' A row that is already checked out returns True without writing anything while
                    ' its copy is on disk, so that copy is never overwritten; a copy that is gone
                    ' (deleted by a restore that replaces it) is written anew.
                    If DRead.GetInt32(2) = 1 AndAlso File.Exists(FilePath) Then
                        Return True
                    End If

                    ' CreateNew throws when a file already exists at the path, for example when
                    ' CheckOut is 0 but a file is still there. The row stays unchanged and the
                    ' function returns False.
                    fs = New System.IO.FileStream(FilePath, FileMode.CreateNew)
                    bw = New BinaryWriter(fs)

                    Try
                        bw.Write(cdata)
                    Finally
                        bw.Close()
                        fs.Close()
                    End Try

                    ' The flag is set only after the writer has closed without error, so a failed
                    ' write never marks the row as checked out.
                    .CommandText = "UPDATE FileStore SET TimeStamp = GETDATE(), CheckOut = 1 WHERE ID = " & ID.ToString
                    .ExecuteNonQuery()
                Loop
                DRead.Close()

                Return True
            End With
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileCheckOut")
            Return False
        Finally
            If Not DRead Is Nothing Then
                DRead.Dispose()
                DRead = Nothing
            End If
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
            clsSettings.FILEOPERATION = False
        End Try
    End Function
    ''' <summary>
    ''' This reverses FileCheckOut. The disk copy is read back into FileData, CheckOut is cleared,
    ''' and the copy is deleted. An unknown ID returns True without doing anything.
    ''' </summary>
    Public Function FileCheckIn(ByVal ID As Integer) As Boolean
        Dim SQL As SqlCeCommand
        Dim DRead As SqlCeDataReader
        Dim cdata() As Byte

        clsSettings.FILEOPERATION = True
        Try
            SQL = cnSQL.CreateCommand
            With SQL
                .CommandText = "SELECT Path FROM FileStore Where ID = " & ID.ToString
                DRead = .ExecuteReader(CommandBehavior.SingleResult)

                Do While DRead.Read
                    Dim FilePath As String
                    Dim fs As IO.FileStream
                    Dim br As IO.BinaryReader
                    FilePath = DRead.GetString(0)
                    ' A missing disk copy throws here, before any update. The error is logged, the
                    ' function returns False, and the stored bytes and CheckOut flag stay as they
                    ' were.
                    fs = New FileStream(FilePath, FileMode.Open)
                    br = New BinaryReader(fs)

                    cdata = br.ReadBytes(fs.Length)
                    br.Close()
                    fs.Close()

                    .CommandText = "UPDATE FileStore SET TimeStamp = GETDATE(), FileData = ?, CheckOut = 0 WHERE ID = " & ID.ToString
                    .Parameters.Add("@0", SqlDbType.Image).Value = cdata
                    .Prepare()
                    .ExecuteNonQuery()
                    ' The delete comes after the update, so a failed update leaves the disk copy
                    ' in place.
                    System.IO.File.Delete(FilePath)
                Loop
                DRead.Close()
                Return True
            End With
        Catch ex As Exception
            LogError(ex, Me.ToString & ".FileCheckIn")
            Return False
        Finally
            If Not DRead Is Nothing Then
                DRead.Dispose()
                DRead = Nothing
            End If
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
            clsSettings.FILEOPERATION = False
        End Try
    End Function
    ''' <summary>
    ''' With Rescue, the row is deleted only after FileCheckOut has succeeded, so a copy of the
    ''' bytes exists at the stored path. If the row was already checked out and its copy exists,
    ''' that existing copy is the one kept.
    ''' </summary>
    Public Function FileDeleteFile(ByVal ID As Integer, ByVal Rescue As Boolean) As Boolean
        Dim SQL As SqlCeCommand
        If Rescue Then
            If Not FileCheckOut(ID) Then Return False
        End If
        Try
            SQL = New SqlCeCommand
            With SQL
                .CommandType = CommandType.Text
                .Connection = cnSQL
                .CommandText = "DELETE FROM FileStore WHERE ID = " & ID
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' This deletes the row with no check-out step. A missing ID still returns True.
    ''' </summary>
    Public Function FileDeleteNote(ByVal ID As Integer) As Boolean
        Dim SQL As SqlCeCommand
        Try
            SQL = New SqlCeCommand
            With SQL
                .CommandType = CommandType.Text
                .Connection = cnSQL
                .CommandText = "DELETE FROM FileStore WHERE ID = " & ID
                .ExecuteNonQuery()
            End With
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not SQL Is Nothing Then
                SQL.Dispose()
                SQL = Nothing
            End If
        End Try
    End Function
#End Region
#Region "Import/Export"

    ''' <summary>
    ''' The importer works on this instance's current connection. Only MYCODESLITE is handled; any
    ''' other type returns False. Any exception from the importer also becomes False.
    ''' </summary>
    Public Function DataImport(ByVal Type As IMPORTTYPE, ByVal File As String, Optional ByVal Password As String = "") As Boolean
        Dim ImEx As New cls_ImEx(cnSQL)
        clsSettings.FILEOPERATION = True
        Try
            Select Case Type
                Case IMPORTTYPE.MYCODESLITE
                    Return ImEx.Import_myCodes_lite(File, Password)
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        Finally
            ImEx = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function
    ''' <summary>
    ''' XML and TEXT each go to their own cls_ImEx export method. An unhandled type, or any
    ''' exception, returns False.
    ''' </summary>
    Public Function DataExport(ByVal Type As EXPORTTYPE, ByVal File As String) As Boolean
        Dim ImEx As New cls_ImEx(cnSQL)
        clsSettings.FILEOPERATION = True
        Try
            Select Case Type
                Case EXPORTTYPE.XML
                    Return ImEx.Export_XML(File)
                Case EXPORTTYPE.TEXT
                    Return ImEx.Export_Text(File)
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        Finally
            ImEx = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function
    ''' <summary>
    ''' This checks a password against the import file through cls_ImEx. Only MYCODESLITE is
    ''' handled, and any other type or any exception returns False.
    ''' </summary>
    Public Function DataCheckPassword(ByVal Type As IMPORTTYPE, ByVal File As String, ByVal Password As String) As Boolean
        Dim ImEx As New cls_ImEx(cnSQL)
        clsSettings.FILEOPERATION = True
        Try
            Select Case Type
                Case IMPORTTYPE.MYCODESLITE
                    Return ImEx.CheckPassword_myCodes_lite(File, Password)
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        Finally
            ImEx = Nothing
            clsSettings.FILEOPERATION = False
        End Try
    End Function
#End Region
End Class
