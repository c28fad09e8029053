' Moves safe content in and out of the database behind the connection passed to the constructor.
' Import reads a myCodes lite XML file and uses the nested importer to decrypt its category and
' content rows into a DataSet. It then registers a three-field "myCodes lite" card through
' clsSettings and inserts categories and items inside one transaction, rolling back and removing
' the card on any error. Both exports read every Category row and then that category's Item rows,
' looking up each item's card for its field labels and count. They build the whole output in a
' StringBuilder, write it in one go, and delete the file if anything fails.
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Class cls_ImEx

#Region "DB"

    ''' <summary>
    ''' Supplied by the caller and used as is; it must be open before import or export run their
    ''' commands.
    ''' </summary>
    Private cnSQL As SqlCeConnection

    Public Sub New(ByRef Connection As SqlCeConnection)
        Me.cnSQL = Connection
    End Sub

#End Region

#Region "Import"

#Region "myCodes lite"

#Region "import class"

    ''' <summary>
    ''' Reads a myCodes lite export file and holds its decrypted contents in dsetData;
    ''' DecryptDataSet must run before DecryptDataRow, because DecryptDataRow builds rows from
    ''' dsetData's tables.
    ''' </summary>
    Public Class cls_Import_myCodes_lite

#Region "Private Vars"

        Private dsetDataExtern As DataSet
        ''' <summary>
        ''' Friend so the enclosing class can read the decrypted tables after DecryptDataSet; it has
        ''' the same schema as the file, with the encrypted columns replaced by plain text.
        ''' </summary>
        Friend dsetData As DataSet
        Private clsCrypt As myCodes.clsCrypto

#End Region

#Region "Methods"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Selects which columns DecryptDataRow decrypts: CAT rows come from table 1, DATA rows
        ''' from table 0.
        ''' </summary>
        Public Enum DRowType
            CAT = 0
            DATA = 1
        End Enum

        ' Decrypt the DataSet (File)
        Public Function DecryptDataSet(ByVal Path As String, ByVal Password As String) As Boolean

            ' load the file from xml
            dsetDataExtern = New DataSet("myCodes")

            ' File and decryption errors pass to the caller as exceptions; the method itself only
            ' ever returns True.
            dsetDataExtern.ReadXml(Path)

            ' create the local dataset copy and add the tables
            dsetData = dsetDataExtern.Clone
            Dim drow As DataRow

            ' now read through all the rows of the tables and decrypt them
            For Each drow In dsetDataExtern.Tables(0).Rows
                ' Clone gave dsetData the file's schema with no rows. Add takes only the
                ' ItemArray, because the row DecryptDataRow returns is created by dsetData's own
                ' table but never attached to it.
                dsetData.Tables(0).Rows.Add(Me.DecryptDataRow(drow, DRowType.DATA, Password).ItemArray)
            Next

            For Each drow In dsetDataExtern.Tables(1).Rows
                dsetData.Tables(1).Rows.Add(Me.DecryptDataRow(drow, DRowType.CAT, Password).ItemArray)
            Next

            ' everything ready !
            dsetData.AcceptChanges()
            ' AcceptChanges has marked the added rows unchanged; the encrypted source set is
            ' dropped, since only dsetData is needed afterwards.
            dsetDataExtern = Nothing
            Return True
        End Function

        ' Decrypt the DataRow (File)
        Public Function DecryptDataRow(ByVal drow As DataRow, ByVal Type As DRowType, ByVal Password As String) As DataRow

            ' Copies the source row into a new, unattached row of the matching dsetData table,
            ' then replaces the encrypted columns in place: items 1 and 2 for CAT, items 2, 3 and
            ' 4 for DATA. Both the string-to-bytes and bytes-to-string steps use Encoding.Default.
            ' Any other Type returns Nothing.
            Select Case Type
                Case DRowType.CAT

                    Dim drowCopy As DataRow = dsetData.Tables(1).NewRow
                    drowCopy.ItemArray = drow.ItemArray

                    Dim DecryptedData As Byte()

                    With drowCopy
                        DecryptedData = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(1))))
                        .Item(1) = System.Text.Encoding.Default.GetString(DecryptedData, 0, DecryptedData.Length)
                        DecryptedData = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(2))))
                        .Item(2) = System.Text.Encoding.Default.GetString(DecryptedData, 0, DecryptedData.Length)
                    End With

                    Return drowCopy


                Case DRowType.DATA

                    Dim drowCopy As DataRow = dsetData.Tables(0).NewRow
                    drowCopy.ItemArray = drow.ItemArray

                    Dim DecryptedData As Byte()
                    With drowCopy
                        DecryptedData = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(2))))
                        .Item(2) = System.Text.Encoding.Default.GetString(DecryptedData, 0, DecryptedData.Length)
                        DecryptedData = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(3))))
                        .Item(3) = System.Text.Encoding.Default.GetString(DecryptedData, 0, DecryptedData.Length)
                        DecryptedData = clsCrypto.Decrypt(Password, System.Text.Encoding.Default.GetBytes(CStr(.Item(4))))
                        .Item(4) = System.Text.Encoding.Default.GetString(DecryptedData, 0, DecryptedData.Length)
                    End With

                    Return drowCopy

            End Select


        End Function

        ''' <summary>
        ''' Judges the password only by whether decrypting column 1 of the first row of table 1
        ''' throws; the decrypted value is not compared. An empty table also throws inside the Try
        ''' and gives False, while errors from ReadXml reach the caller.
        ''' </summary>
        Public Function CheckPassword(ByVal Path As String, ByVal Password As String) As Boolean

            Dim dset As New DataSet
            dset.ReadXml(Path)

            Try
                Dim TestData As Byte() = System.Text.Encoding.Default.GetBytes(CStr(dset.Tables(1).Rows(0).Item(1)))
                clsCrypto.Decrypt(Password, TestData)
            Catch ex As Exception
                dset = Nothing
                Return False
            End Try
            dset = Nothing
            Return True

        End Function

#End Region

    End Class

#End Region

    ''' <summary>
    ''' The result of CardsAddCard is kept so that the card is deleted on failure only when this
    ''' call created it. The three labels and the type codes 0, 1 and 4 line up with Field00 to
    ''' Field02, which are filled below.
    ''' </summary>
    Public Function Import_myCodes_lite(ByVal File As String, ByVal Password As String) As Boolean

        Dim CardCreated As Boolean = clsSettings.CardsAddCard("myCodes lite", _
                                    "", _
                                    New String() {intLT.getMessage("lblName"), _
                                                    intLT.getMessage("lblDescription"), _
                                                    intLT.getMessage("lblValue")}, _
                                    New Integer() {0, 1, 4})

        ' Create a CLS for importing
        Dim clsMCLImport As New cls_Import_myCodes_lite

        If clsMCLImport.DecryptDataSet(File, Password) = True Then

            ' Now check all data in the clsMCLImport.dsetData and import everything 1:1
            Dim dsetData As DataSet = clsMCLImport.dsetData

            ' All inserts share this transaction, so a failure anywhere undoes every category and
            ' item written by this import.
            Dim cnTrans As SqlCeTransaction = cnSQL.BeginTransaction

            Dim drowCat As DataRow
            Dim dvItems As DataView

            Dim cmdInsert As SqlCeCommand
            Dim cmdGetCatID As SqlCeCommand

            Dim CategoryID As Integer


            Try
                cmdInsert = New SqlCeCommand
                cmdInsert.CommandType = CommandType.Text
                cmdInsert.Connection = cnSQL
                cmdInsert.Transaction = cnTrans

                cmdGetCatID = New SqlCeCommand
                cmdGetCatID.CommandType = CommandType.Text
                cmdGetCatID.Connection = cnSQL
                cmdGetCatID.Transaction = cnTrans


                For Each drowCat In dsetData.Tables("tblCategory").Rows

                    ' Quotes are doubled for the SQL literals; the description gets a line break
                    ' and "(myCodes lite)" appended, and CardDefault names the card created above.
                    cmdInsert.CommandText = "INSERT INTO Category (Name, Description, CardDefault) VALUES ('" _
                                            & drowCat.Item("Name").ToString.Replace("'", "''") & "', '" _
                                            & drowCat.Item("Description").ToString.Replace("'", "''") _
                                            & vbCrLf & "(myCodes lite)', 'myCodes lite')"

                    cmdInsert.ExecuteNonQuery()

                    ' Takes the highest ID as the row just inserted, which relies on IDs growing
                    ' with each insert; it runs in the same transaction, so it sees the
                    ' uncommitted row.
                    cmdGetCatID.CommandText = "SELECT ID FROM Category ORDER BY ID DESC"

                    CategoryID = CInt(cmdGetCatID.ExecuteScalar)

                    dvItems = New DataView(dsetData.Tables("tblContent"))
                    ' Picks this category's content rows by comparing their Category column with
                    ' the file's category ID as a string, e.g. Category = '3'.
                    dvItems.RowFilter = "Category = '" & drowCat.Item("ID") & "'"

                    Dim cnt As Integer
                    For cnt = 0 To dvItems.Count - 1

                        ' Name, Description and Value go to Field00, Field01 and Field02 in the
                        ' order of the card labels, under the ID the database gave the new
                        ' category rather than the file's ID.
                        cmdInsert.CommandText = "INSERT INTO Item (Category, Card, Field00, Field01, Field02) VALUES (" _
                                                & CategoryID.ToString & ", 'myCodes lite', '" _
                                                & dvItems(cnt).Item("Name").ToString.Replace("'", "''") & "', '" _
                                                & dvItems(cnt).Item("Description").ToString.Replace("'", "''") & "', '" _
                                                & dvItems(cnt).Item("Value").ToString.Replace("'", "''") & "')"

                        cmdInsert.ExecuteNonQuery()
                    Next
                    dvItems.Dispose()

                Next


                cnTrans.Commit()

                Return True

            Catch ex As Exception
                ' Rolls back every insert of this run and removes the card only if CardsAddCard
                ' reported creating it, then logs the error and returns False.
                If Not cnTrans Is Nothing Then
                    cnTrans.Rollback()
                End If
                If CardCreated Then clsSettings.CardsDeleteCard("myCodes lite")

                LogError(ex, Me.ToString & ".Import_myCodes_lite")
                Return False
            Finally
                If Not cmdGetCatID Is Nothing Then
                    cmdGetCatID.Dispose()
                    cmdGetCatID = Nothing
                End If
                If Not cmdInsert Is Nothing Then
                    cmdInsert.Dispose()
                    cmdInsert = Nothing
                End If
                dsetData = Nothing
                clsMCLImport = Nothing
            End Try

        Else
            ' import failed !
            clsMCLImport = Nothing
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only tests the password against the file; nothing is imported.
    ''' </summary>
    Public Function CheckPassword_myCodes_lite(ByVal File As String, ByVal Password As String) As Boolean

        Dim clsMCLImport As New cls_Import_myCodes_lite
        Return clsMCLImport.CheckPassword(File, Password)

    End Function

#End Region

#End Region

#Region "Export"

    Public Function Export_XML(ByVal File As String) As Boolean

        ' Any existing file is deleted up front, so a failed export leaves no file at this path
        ' rather than the previous one.
        If System.IO.File.Exists(File) Then System.IO.File.Delete(File)

        ' create necessary objects
        Dim builder As New System.Text.StringBuilder

        Dim cmdMain As SqlCeCommand
        Dim cmdItems As SqlCeCommand
        Dim drMain As SqlCeDataReader
        Dim drItems As SqlCeDataReader
        Dim drowCard As DataRow

        ' objects for file writing
        Dim sw As System.IO.StreamWriter

        Try

            ' builder the root
            builder.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
            builder.Append(vbCrLf)
            builder.Append("<myCodesExport>")
            builder.Append(vbCrLf)

            ' build settings
            builder.Append(" <Export>")
            builder.Append(vbCrLf)
            ' Tag names are the texts returned by intLT.getMessage, and only element contents go
            ' through XMLEscape; the export date and time use the current culture's long formats.
            builder.Append("     <" & intLT.getMessage("lblDatabase") & ">" & XMLEscape(clsSettings.SafeGetActive) & "</" & intLT.getMessage("lblDatabase") & ">")
            builder.Append(vbCrLf)
            builder.Append("     <" & intLT.getMessage("lblExportDate") & ">" & System.DateTime.Now.ToLongDateString & "</" & intLT.getMessage("lblExportDate") & ">")
            builder.Append(vbCrLf)
            builder.Append("     <" & intLT.getMessage("lblExportTime") & ">" & System.DateTime.Now.ToLongTimeString & "</" & intLT.getMessage("lblExportTime") & ">")
            builder.Append(vbCrLf)
            builder.Append(" </Export>")
            builder.Append(vbCrLf)

            ' init the commands
            cmdMain = New SqlCeCommand
            cmdMain.CommandType = CommandType.Text
            cmdMain.Connection = cnSQL
            cmdItems = New SqlCeCommand
            cmdItems.CommandType = CommandType.Text
            cmdItems.Connection = cnSQL

            cmdMain.CommandText = "SELECT * FROM Category"
            ' The category reader stays open while each category's items are read with cmdItems on
            ' the same connection.
            drMain = cmdMain.ExecuteReader()

            ' go through the categories and build our data
            While drMain.Read()
                builder.Append(" <Category>")
                builder.Append(vbCrLf)
                builder.Append("     <" & intLT.getMessage("lblName") & ">" & XMLEscape(drMain("Name").ToString) & "</" & intLT.getMessage("lblName") & ">")
                builder.Append(vbCrLf)
                builder.Append("     <" & intLT.getMessage("lblDescription") & ">" & XMLEscape(drMain("Description").ToString) & "</" & intLT.getMessage("lblDescription") & ">")
                builder.Append(vbCrLf)

                ' get the items of this category
                cmdItems.CommandText = "SELECT * FROM Item WHERE Category = " + drMain("ID").ToString
                ' A new item reader is opened for each category and closed once its rows are read.
                drItems = cmdItems.ExecuteReader()

                ' build the records
                While drItems.Read()

                    ' get the card definition
                    drowCard = clsSettings.CardsGetCard(drItems("Card").ToString)

                    ' build the record
                    builder.Append("     <Record>")
                    builder.Append(vbCrLf)

                    Dim cnt As Integer
                    ' The card's FieldCount decides how many fields are written. For example, a
                    ' card with FieldCount 3 gives Field00 to Field02, each with the card's label
                    ' as the Name attribute and the item's value as content.
                    For cnt = 0 To CInt(drowCard("FieldCount")) - 1
                        builder.Append("         <Field" & cnt.ToString.PadLeft(2, "0"c) & " Name=""" & XMLEscape(drowCard("Field" & cnt.ToString.PadLeft(2, "0"c)).ToString) & """>" & XMLEscape(drItems("Field" & cnt.ToString.PadLeft(2, "0"c)).ToString) & "</Field" & cnt.ToString.PadLeft(2, "0"c) & ">")
                        builder.Append(vbCrLf)
                    Next

                    builder.Append("     </Record>")
                    builder.Append(vbCrLf)

                    ' Free the card object
                    drowCard = Nothing

                End While

                ' close the items
                drItems.Close()

                ' end the category
                builder.Append(" </Category>")
                builder.Append(vbCrLf)

            End While

            drMain.Close()

            builder.Append("</myCodesExport>")

            ' The document is written only after every row has been read; a StreamWriter given
            ' just a path writes UTF-8, matching the declaration at the top.
            sw = New StreamWriter(File)
            sw.Write(builder)
            sw.Close()

            Return True

        Catch ex As Exception
            ' On error the writer is closed and any partial file is removed before logging, so the
            ' caller sees False and no output file.
            If Not sw Is Nothing Then sw.Close()
            If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
            LogError(ex, Me.ToString & ".Export_XML")
            Return False
        Finally
            ' Cleanup runs on both success and failure; readers are released before the commands
            ' that produced them.
            If Not drItems Is Nothing Then
                drItems.Dispose()
                drItems = Nothing
            End If
            If Not cmdItems Is Nothing Then
                cmdItems.Dispose()
                cmdItems = Nothing
            End If
            If Not drMain Is Nothing Then
                drMain.Dispose()
                drMain = Nothing
            End If
            If Not cmdMain Is Nothing Then
                cmdMain.Dispose()
                cmdMain = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Same traversal as Export_XML, but it writes plain label, tab, value lines with no escaping.
    ''' A line of # signs and a line of underscores frame each category header, and a line of dashes
    ''' ends every record.
    ''' </summary>
    Public Function Export_Text(ByVal File As String) As Boolean

        If System.IO.File.Exists(File) Then System.IO.File.Delete(File)

        ' create necessary objects
        Dim builder As New System.Text.StringBuilder

        Dim cmdMain As SqlCeCommand
        Dim cmdItems As SqlCeCommand
        Dim drMain As SqlCeDataReader
        Dim drItems As SqlCeDataReader
        Dim drowCard As DataRow

        ' objects for file writing
        Dim sw As System.IO.StreamWriter

        Try

            ' build settings
            builder.Append(intLT.getMessage("lblDatabase") & ":" & vbTab & clsSettings.SafeGetActive)
            builder.Append(vbCrLf)
            builder.Append(intLT.getMessage("lblExportDate") & ":" & vbTab & System.DateTime.Now.ToLongDateString)
            builder.Append(vbCrLf)
            builder.Append(intLT.getMessage("lblExportTime") & ":" & vbTab & System.DateTime.Now.ToLongTimeString)
            builder.Append(vbCrLf)

            ' init the commands
            cmdMain = New SqlCeCommand
            cmdMain.CommandType = CommandType.Text
            cmdMain.Connection = cnSQL
            cmdItems = New SqlCeCommand
            cmdItems.CommandType = CommandType.Text
            cmdItems.Connection = cnSQL

            cmdMain.CommandText = "SELECT * FROM Category"
            drMain = cmdMain.ExecuteReader()

            ' go through the categories and build our data
            While drMain.Read()
                builder.Append("################################")
                builder.Append(vbCrLf)
                builder.Append(intLT.getMessage("lblName") & ":" & vbTab & drMain("Name").ToString)
                builder.Append(vbCrLf)
                builder.Append(intLT.getMessage("lblDescription") & ":" & vbTab & drMain("Description").ToString)
                builder.Append(vbCrLf)
                builder.Append("_________________________________")
                builder.Append(vbCrLf)

                ' get the items of this category
                cmdItems.CommandText = "SELECT * FROM Item WHERE Category = " + drMain("ID").ToString
                drItems = cmdItems.ExecuteReader()

                ' build the records
                While drItems.Read()

                    ' get the card definition
                    drowCard = clsSettings.CardsGetCard(drItems("Card").ToString)

                    Dim cnt As Integer
                    ' Each line pairs the card's label in FieldNN with the item's value in the
                    ' same column, written as label, colon, tab, value.
                    For cnt = 0 To CInt(drowCard("FieldCount")) - 1
                        builder.Append(drowCard("Field" & cnt.ToString.PadLeft(2, "0"c)).ToString & ":" & vbTab & drItems("Field" & cnt.ToString.PadLeft(2, "0"c)).ToString)
                        builder.Append(vbCrLf)
                    Next

                    builder.Append("--------------------------------")
                    builder.Append(vbCrLf)

                    ' Free the card object
                    drowCard = Nothing

                End While

                ' close the items
                drItems.Close()

            End While

            drMain.Close()

            ' Written in one step after all categories are built; on error the partial file is
            ' deleted, as in Export_XML.
            sw = New StreamWriter(File)
            sw.Write(builder)
            sw.Close()

            Return True

        Catch ex As Exception
            If Not sw Is Nothing Then sw.Close()
            If System.IO.File.Exists(File) Then System.IO.File.Delete(File)
            LogError(ex, Me.ToString & ".Export_Text")
            Return False
        Finally
            If Not drItems Is Nothing Then
                drItems.Dispose()
                drItems = Nothing
            End If
            If Not cmdItems Is Nothing Then
                cmdItems.Dispose()
                cmdItems = Nothing
            End If
            If Not drMain Is Nothing Then
                drMain.Dispose()
                drMain = Nothing
            End If
            If Not cmdMain Is Nothing Then
                cmdMain.Dispose()
                cmdMain = Nothing
            End If
        End Try

    End Function

#End Region

End Class
