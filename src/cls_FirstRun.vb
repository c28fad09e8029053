' Sets up a fresh configuration store on first start. CreateDatabase makes a new
' password-protected, encrypted SQL Server CE database file at the path given to the constructor.
' FirstRun then opens a connection to it, creates the Settings, Safes and Cards tables, and
' inserts one Settings row and one standard card. Each step runs only if the one before returned
' True, so FirstRun returns True only when all three succeed. The connection is kept in a field,
' closed at the end of FirstRun, and released only by Dispose.
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Windows.Forms

Public Class cls_FirstRun

#Region "Vars"

    ''' <summary>
    ''' Database file path, used both to create the file and to build the connection string.
    ''' </summary>
    Private strConfigPath As String

    ''' <summary>
    ''' Opened by FirstRun once the file exists and used by CreateTables and CreateStandards; stays
    ''' Nothing if creation fails.
    ''' </summary>
    Private cnSQL As SqlCeConnection

#End Region

#Region "Methods"

    ' Konstruktor
    Public Sub New(ByVal Config As String)

        strConfigPath = Config

    End Sub

    ''' <summary>
    ''' Closes and releases the connection left by FirstRun; does nothing when no connection was
    ''' ever opened.
    ''' </summary>
    Public Sub Dispose()

        If Not cnSQL Is Nothing Then
            cnSQL.Close()
            cnSQL.Dispose()
            cnSQL = Nothing
        End If

    End Sub

    ' Einstellungen für ersten Start erstellen
    Public Function FirstRun() As Boolean

        ' CreateDatabase returns False on a SqlCeException, for example when a database file
        ' already exists at the path; in that case no connection is opened.
        If CreateDatabase() Then
            ' Uses the same password as CreateDatabase. The connection must be open before
            ' CreateTables and CreateStandards run their commands, and an exception from Open is
            ' not caught here.
            cnSQL = New SqlCeConnection("Data Source=" & strConfigPath & ";password=DB_PASSWORD_PLACEHOLDER")
            cnSQL.Open()
            If CreateTables() Then
                If CreateStandards() Then
                    FirstRun = True
                Else
                    FirstRun = False
                End If
            Else
                FirstRun = False
            End If
        Else
            FirstRun = False
        End If

        ' Only closes the connection; the object stays in cnSQL until Dispose. This is skipped
        ' when CreateDatabase failed and cnSQL is still Nothing.
        If Not cnSQL Is Nothing Then cnSQL.Close()

    End Function

    ' Neue Datenbank erstellen (SQL)
    Private Function CreateDatabase() As Boolean

        Dim enSQLDB As SqlCeEngine

        Try
            ' The engine only creates the file and is disposed in Finally whether creation
            ' succeeded or threw; exceptions other than SqlCeException reach the caller.
            enSQLDB = New SqlCeEngine("data source=" & strConfigPath & ";password=DB_PASSWORD_PLACEHOLDER;encrypt database=TRUE")
            enSQLDB.CreateDatabase()
            Return True
        Catch ex As SqlCeException
            Return False
        Finally
            If Not enSQLDB Is Nothing Then
                enSQLDB.Dispose()
                enSQLDB = Nothing
            End If
        End Try

    End Function

    ' Tabellen anlegen
    Private Function CreateTables() As Boolean

        Dim cmdCommand As New SqlCeCommand
        cmdCommand.Connection = cnSQL

        Try

            ' Settings holds a single row of options; the column defaults cover what the
            ' CreateStandards insert leaves out, such as Mode1 to Mode3.
            Dim strSQL As String = "CREATE TABLE Settings ( " & _
                        "Password nvarchar(16) DEFAULT '', " & _
                        "SafeMode int DEFAULT 0, " & _
                        "IdleTime int DEFAULT 15, " & _
                        "EnableSound int DEFAULT 1, " & _
                        "UnlockTime datetime DEFAULT GETDATE(), " & _
                        "DefaultStorage nvarchar(255) DEFAULT '\My Documents', " & _
                        "Version nvarchar(16) DEFAULT '', " & _
                        "Mode1 int DEFAULT 0, " & _
                        "Mode2 int DEFAULT 0, " & _
                        "Mode3 int DEFAULT 0 )"

            cmdCommand.CommandText = strSQL
            ' The statements run one after another on the open connection; the first
            ' SqlCeException stops the sequence, is shown to the user and makes the method return
            ' False.
            cmdCommand.ExecuteNonQuery()

            ' Safes gets an identity ID starting at 1 and rising by 1; Name and Path must always
            ' be given.
            strSQL = "CREATE TABLE Safes ( " & _
                        "ID int IDENTITY(1,1) PRIMARY KEY, " & _
                        "Name nvarchar(64) NOT NULL, " & _
                        "Path nvarchar(255) NOT NULL, " & _
                        "Encrypted int DEFAULT 1, " & _
                        "Active int DEFAULT 0 )"

            cmdCommand.CommandText = strSQL
            cmdCommand.ExecuteNonQuery()

            ' Cards is keyed by Name and has twenty FieldNN label columns, each paired with a
            ' TypeNN int, plus FieldCount defaulting to 20 and a Standard flag.
            strSQL = "CREATE TABLE Cards ( " & _
                        "Name nvarchar(64) PRIMARY KEY, " & _
                        "Icon nvarchar(255) DEFAULT '', " & _
                        "FieldCount int DEFAULT 20, " & _
                        "Field00 nvarchar(64) DEFAULT '', " & _
                        "Type00 int DEFAULT 0, " & _
                        "Field01 nvarchar(64) DEFAULT '', " & _
                        "Type01 int DEFAULT 0, " & _
                        "Field02 nvarchar(64) DEFAULT '', " & _
                        "Type02 int DEFAULT 0, " & _
                        "Field03 nvarchar(64) DEFAULT '', " & _
                        "Type03 int DEFAULT 0, " & _
                        "Field04 nvarchar(64) DEFAULT '', " & _
                        "Type04 int DEFAULT 0, " & _
                        "Field05 nvarchar(64) DEFAULT '', " & _
                        "Type05 int DEFAULT 0, " & _
                        "Field06 nvarchar(64) DEFAULT '', " & _
                        "Type06 int DEFAULT 0, " & _
                        "Field07 nvarchar(64) DEFAULT '', " & _
                        "Type07 int DEFAULT 0, " & _
                        "Field08 nvarchar(64) DEFAULT '', " & _
                        "Type08 int DEFAULT 0, " & _
                        "Field09 nvarchar(64) DEFAULT '', " & _
                        "Type09 int DEFAULT 0, " & _
                        "Field10 nvarchar(64) DEFAULT '', " & _
                        "Type10 int DEFAULT 0, " & _
                        "Field11 nvarchar(64) DEFAULT '', " & _
                        "Type11 int DEFAULT 0, " & _
                        "Field12 nvarchar(64) DEFAULT '', " & _
                        "Type12 int DEFAULT 0, " & _
                        "Field13 nvarchar(64) DEFAULT '', " & _
                        "Type13 int DEFAULT 0, " & _
                        "Field14 nvarchar(64) DEFAULT '', " & _
                        "Type14 int DEFAULT 0, " & _
                        "Field15 nvarchar(64) DEFAULT '', " & _
                        "Type15 int DEFAULT 0, " & _
                        "Field16 nvarchar(64) DEFAULT '', " & _
                        "Type16 int DEFAULT 0, " & _
                        "Field17 nvarchar(64) DEFAULT '', " & _
                        "Type17 int DEFAULT 0, " & _
                        "Field18 nvarchar(64) DEFAULT '', " & _
                        "Type18 int DEFAULT 0, " & _
                        "Field19 nvarchar(64) DEFAULT '', " & _
                        "Type19 int DEFAULT 0, " & _
                        "Standard int DEFAULT 0 )"

            cmdCommand.CommandText = strSQL
            cmdCommand.ExecuteNonQuery()

            Return True

        Catch ex As SqlCeException

            MessageBox.Show(ex.Message)
            Return False
        Finally
            If Not cmdCommand Is Nothing Then
                cmdCommand.Dispose()
                cmdCommand = Nothing
            End If
        End Try

    End Function

    ' Standarddaten anlegen
    Private Function CreateStandards() As Boolean

        Dim cmdCommand As New SqlCeCommand
        cmdCommand.Connection = cnSQL

        Try

            Dim strSQL As String

            ' Version stores the executing assembly's version in its four-part form, such as
            ' 1.2.0.0.
            strSQL = "INSERT INTO Settings (Password, SafeMode, IdleTime, EnableSound, UnlockTime, DefaultStorage, Version ) " & _
                        "VALUES ('', 0, 1, 1, GETDATE(), '\My Documents', '" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString & "' )"

            cmdCommand.CommandText = strSQL
            cmdCommand.ExecuteNonQuery()

            ' Builds the column list Name, Icon, Standard, Field00 to Field19; the loop leaves a
            ' trailing comma and space, which the Remove below strips two characters from the end.
            strSQL = "INSERT INTO Cards (Name, Icon, Standard, "
            Dim i As Integer
            For i = 0 To 19
                strSQL = strSQL & "Field" & i.ToString.PadLeft(2, "0"c) & ", "
            Next

            strSQL = strSQL.Remove(strSQL.Length - 2, 2)

            ' The standard card's name is the lblStandard text with single quotes doubled so it
            ' stays a valid SQL literal; Icon is empty and Standard is 1.
            strSQL = strSQL & " ) " & "VALUES ('" & intLT.getMessage("lblStandard").Replace("'", "''") & "', '', 1,"

            For i = 0 To 19
                ' Each label is the lblField text, a space and i + 1, so Field00 gets number 1 and
                ' Field19 gets 20; the TypeNN columns are not listed and take their default 0.
                strSQL = strSQL & "'" & intLT.getMessage("lblField").Replace("'", "''") & " " + (i + 1).ToString & "', "
            Next

            ' Strips the last comma and space before the closing bracket; the value order must
            ' match the column order built above.
            strSQL = strSQL.Remove(strSQL.Length - 2, 2)

            strSQL = strSQL & " )"

            cmdCommand.CommandText = strSQL
            cmdCommand.ExecuteNonQuery()

            Return True

        Catch ex As SqlCeException

            MessageBox.Show(ex.Message)
            Return False
        Finally
            If Not cmdCommand Is Nothing Then
                cmdCommand.Dispose()
                cmdCommand = Nothing
            End If
        End Try

    End Function

#End Region

End Class
