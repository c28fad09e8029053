' Shows one list dialog that lets the user pick, add, edit, copy or delete databases, cards,
' categories or stored files and notes. The mode is fixed by the CHOICETYPE given to the
' constructor. The constructor calls LoadData, which clears ladvChoice and rebuilds its rows from
' the matching list of clsSettings or clsSafe, putting values at fixed item positions that
' ladvChoice_CellClick later reads back by index. Add actions from the toolbar and from cmdAdd
' open a child form modally and call LoadData again when it returns OK. A selection ends the
' dialog with DialogResult.Yes and leaves the result in iID, strID or imgIcon for the caller; Back
' gives Cancel, and closing is refused while clsSafe reports LOCKED.
Imports pocketWorks.int.ColorSelector
Imports myCodes.modMain
Imports System
Imports System.Drawing
Imports System.Data
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.ComponentModel
Imports pocketWorks.dev.Audio
Imports pocketWorks.dev.License
Imports Resco.Controls

Partial Public Class frm_Choice

    ''' <summary>
    ''' Parameterless constructor used by the designer. The typed constructor chains to it, so
    ''' InitializeComponent has created ladvChoice and the buttons before LoadData fills them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Diese Anweisung ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie den Initialisierungscode nach dem Aufruf von InitializeComponent hinzu

    End Sub

#Region "Form Variables"
    'Forms
    Dim frmDB As frm_DB
    ''' <summary>
    ''' Each child dialog is created fresh for one ShowDialog and disposed right after it returns.
    ''' No instance is reused between clicks, so these fields only hold the form that is currently
    ''' open.
    ''' </summary>
    Dim frmDBAdd As frm_DBAdd
    Dim frmCards As frm_Cards
    Dim frmCategory As frm_Category
    Dim frmFile As frm_File
    Dim frmSignature As frm_Signature
    ''' <summary>
    ''' Only the File branch of LoadData creates this player. The voice-note cell uses it to toggle
    ''' play and stop, and the Edit cell and the Closing handler stop it.
    ''' </summary>
    Dim plrWave As Player
    'Variables Definition
    Dim clsHelper As New int_pW_Helper
    ''' <summary>
    ''' When False, clicking a card name does nothing, so the dialog can manage cards without
    ''' returning one.
    ''' </summary>
    Dim bSelect As Boolean
    ''' <summary>
    ''' Handed to FillToolBar on load and decides which toolbar buttons appear.
    ''' </summary>
    Dim ToolBarType As TBARTYPE
    Private Choice As CHOICETYPE
    ''' <summary>
    ''' These are the results the caller reads after DialogResult.Yes. iID and imgIcon are set only
    ''' when a category is chosen. strID holds the chosen card or category name, and it is reset to
    ''' empty after a category is deleted.
    ''' </summary>
    Public iID As Integer
    Public strID As String
    Public imgIcon As Image

    'Constructor with 3 Possible Variables
    Friend Sub New(ByVal ToolBarType As TBARTYPE, ByVal Type As CHOICETYPE, Optional ByVal DoSelect As Boolean = True)
        Me.New()
        Me.ToolBarType = ToolBarType
        Choice = Type
        bSelect = DoSelect
        ' FILEOPERATION is raised only while the first load runs and is lowered once the list is
        ' filled; later reloads, triggered by child dialogs, run with it False.
        clsSettings.FILEOPERATION = True
        LoadData()
        clsSettings.FILEOPERATION = False
    End Sub

    ''' <summary>
    ''' The value chosen here selects the data source in LoadData, the header text, the help pages
    ''' and the meaning of every cell click.
    ''' </summary>
    Friend Enum CHOICETYPE
        Database = 0
        Card = 1
        Category = 2
        File = 3
    End Enum
#End Region

#Region "Form Load"
    'Form Procedures
    Private Sub frm_Choice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'Adding Lock Methods
        If Not clsSafe Is Nothing Then
            ' Without clsSafe no lock handlers are attached, so LockScreen and UnlockScreen never
            ' run for this form.
            AddHandler Locked, AddressOf LockScreen
            AddHandler UnLocked, AddressOf UnlockScreen
        End If
        'Buttons
        Me.cmdBack.Image = frmLogIn.limgSmall.Images(3)
        Me.cmdAdd.Image = frmLogIn.limgSmall.Images(18)
        Me.cmdOpen.Image = frmLogIn.limgSmall.Images(21)
        Me.cmdBack.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        Me.cmdOpen.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        ' In Database mode cmdAdd gets no text, because LoadText skips it. It is therefore made
        ' the same size as cmdOpen with a centered image, and cmdOpen is moved to (184, 4) and
        ' shown. In the other modes cmdOpen keeps its designer state.
        If Choice = CHOICETYPE.Database Then
            Me.cmdAdd.Size = cmdOpen.Size
            Me.cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
            Me.cmdOpen.Location = New System.Drawing.Point(184, 4)
            Me.cmdOpen.Visible = True
        Else
            Me.cmdAdd.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        End If
        'Procedures calling
        LoadText()
        LoadColors()
        FillToolBar(tbarMain, ToolBarType)
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "Lock/Unlock Screen"
    ''' <summary>
    ''' Hides the whole list panel while the safe is locked. Any exception is caught and ignored, so
    ''' a failure here never reaches whatever raised Locked.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.pnlChoice.Visible = False
        Catch Ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of LockScreen: shows the list panel again.
    ''' </summary>
    Private Sub UnlockScreen()
        Try
            Me.pnlChoice.Visible = True
        Catch Ex As Exception

        End Try
    End Sub
#End Region

#Region "load Color and Text"
    'Set Colors
    Private Sub LoadColors()
        ' Every color comes from the shared wkBackColor, wkMenuColor, wkTableColor,
        ' wkTableHeaderColor and wkButtonColor values rather than from designer settings.
        Me.BackColor = wkBackColor
        Me.pnlChoice.BackColor = wkBackColor
        Me.pnlChoiceMenu.BackColor = wkMenuColor
        Me.pnlChoiceHeader.BackColor = wkMenuColor
        'Resco lAdvancedList
        Me.ladvChoice.BackColor = wkTableColor
        Me.ladvChoice.GridColor = wkTableHeaderColor
        ' Both row templates get the table color. Template 1 is the shape LoadData uses for
        ' standard cards, and template 0 is used for every other row.
        Me.ladvChoice.Templates(0).BackColor = wkTableColor
        Me.ladvChoice.Templates(1).BackColor = wkTableColor
        Me.ladvChoice.Templates(0).CellTemplates(5).BackColor = wkTableColor
        Me.ladvChoice.Templates(1).CellTemplates(3).BackColor = wkTableColor
        'Buttons
        cmdBack.BackColor = wkButtonColor
        cmdAdd.BackColor = wkButtonColor
        cmdOpen.BackColor = wkButtonColor
    End Sub
    'Set Text
    Private Sub LoadText()
        Me.cmdBack.Text = intLT.getMessage("cmdBack")
        ' cmdAdd stays without text in Database mode, which matches the icon-only layout set up on
        ' Load.
        If Not Choice = CHOICETYPE.Database Then Me.cmdAdd.Text = intLT.getMessage("cmdAdd")
    End Sub
#End Region

#Region "Toolbar"
#Region "Toolbar Handling"
    ''' <summary>
    ''' Toolbar counterpart of cmdAdd_Click for the ADD button, plus Back, Help and Lock. The add
    ''' logic is duplicated here, so a change to one add path has to be made in both.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex, not by their position.
        Select Case e.Button.ImageIndex
            Case TBARITEM.BACK
                ' Setting DialogResult closes the modal dialog with Cancel, so the caller receives
                ' no selection.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case TBARITEM.ADD
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Select Case Choice
                    Case CHOICETYPE.Database
                        ' Unregistered copies may hold at most two databases. With 0 or 1 rows
                        ' adding is allowed; with 2 or more the message shows and nothing opens.
                        ' The cursor is reset before the message box because Exit Sub skips the
                        ' reset at the end.
                        If Not License.REGISTERED AndAlso clsSettings.SafeGetList.Rows.Count > 1 Then
                            Windows.Forms.Cursor.Current = Cursors.Default
                            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If
                        ' Adding passes 0 here, where the Edit cell passes the selected row's id.
                        frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, 0)
                        If frmDB.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        ' The child form is disposed whatever its result; only OK triggers a
                        ' reload.
                        frmDB.Dispose()
                    Case CHOICETYPE.Card
                        ' When clsSafe.SAFE is set, each child form gets the toolbar variant with
                        ' a Lock button. The same choice repeats for every child form opened from
                        ' this dialog.
                        If clsSafe.SAFE Then
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, "")
                        Else
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, "")
                        End If
                        If frmCards.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        frmCards.Dispose()
                    Case CHOICETYPE.File
                        ' For unregistered copies only one stored file or note is allowed: the
                        ' dialog is blocked as soon as FileCount is above 0.
                        If Not License.REGISTERED AndAlso clsSafe.FileCount > 0 Then
                            Windows.Forms.Cursor.Current = Cursors.Default
                            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End If
                        Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            ' Add passes False and 0 here, where the Edit cell passes True and the
                            ' row's ID.
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, False, 0)
                        Else
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELP, False, 0)
                        End If
                        If frmFile.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        frmFile.Dispose()
                    Case CHOICETYPE.Category
                        If clsSafe.SAFE Then
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, 0)
                        Else
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, 0)
                        End If
                        If frmCategory.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        frmCategory.Dispose()
                End Select
            Case TBARITEM.HELP
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' Help pages are chosen by mode and by clsSafe.SAFE, and the SAFE variants add
                ' Help_cmdLock to match the extra button. Without clsSafe the Help_Choice_Safe
                ' pages show in any mode. With clsSafe set in Database mode no case matches, so no
                ' help opens.
                If Not (clsSafe Is Nothing) Then
                    Select Case Choice
                        Case CHOICETYPE.Card
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", _
                                    New String() {"Help_Choice_Cards1", "Help_Choice_Cards2", "Help_Choice_Cards3", "Help_Choice_Cards4", "Help_cmdEdit", _
                                    "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                                    New String() {"Help_Choice_Cards1", "Help_Choice_Cards2", "Help_Choice_Cards3", "Help_Choice_Cards4", "Help_cmdEdit", _
                                    "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                            End If
                        Case CHOICETYPE.Category
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", _
                                    New String() {"Help_Choice_Category1", "Help_Choice_Category2", _
                                    "Help_Choice_Category3", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                                    New String() {"Help_Choice_Category1", "Help_Choice_Category2", _
                                    "Help_Choice_Category3", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                            End If
                        Case CHOICETYPE.File
                            If clsSafe.SAFE Then
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", _
                                    New String() {"Help_Choice_Files1", "Help_Choice_Files2", "Help_Choice_Files3", "Help_Choice_Files4", "Help_Choice_Files5", _
                                    "Help_Choice_Files6", "Help_Choice_Files7", "Help_Choice_Files8", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", _
                                    "Help_cmdHelp", "Help_cmdLock"}, False, False)
                            Else
                                ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                                    New String() {"Help_Choice_Files1", "Help_Choice_Files2", "Help_Choice_Files3", "Help_Choice_Files4", "Help_Choice_Files5", _
                                    "Help_Choice_Files6", "Help_Choice_Files7", "Help_Choice_Files8", "Help_cmdEdit", "Help_cmdDel", "Help_cmdBack", "Help_cmdAdd", _
                                    "Help_cmdHelp"}, False, False)
                            End If
                    End Select
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                        New String() {"Help_Choice_Safe1", "Help_Choice_Safe2", "Help_cmdEdit", "Help_cmdDel", "Help_Choice_Safe3", _
                        "Help_cmdBack", "Help_cmdAdd", "Help_cmdHelp"}, False, False)
                End If
                ' Resets Pushed on the toolbar button at index 2 once the help call has returned.
                tbarMain.Buttons(2).Pushed = False
            Case TBARITEM.LOCK
                Lock()
        End Select
        ' Every branch that did not exit early ends here with the normal cursor.
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region
#End Region

#Region "Load Data in Lists"
    ''' <summary>
    ''' Rebuilds ladvChoice for the current Choice: DataRows is cleared and one row is added per
    ''' source record, so repeated calls never duplicate entries. The item positions set here form a
    ''' contract with ladvChoice_CellClick, which reads them back by index.
    ''' </summary>
    Sub LoadData()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Cells 2 and 3 of template 0 take their images from limgSmall in every mode; each mode
        ' below binds any further cells it needs.
        CType(Me.ladvChoice.Templates(0).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(Me.ladvChoice.Templates(0).CellTemplates(3), ImageCell).ImageList = frmLogIn.limgSmall
        Select Case Choice
            'Database
            Case CHOICETYPE.Database
                Dim drw As DataRow
                Dim rowT As Resco.Controls.Row
                Dim indx As Integer
                'Change Header
                Me.lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_Database")
                ' Clearing first is what lets every add, edit, copy and delete simply call
                ' LoadData to refresh.
                Me.ladvChoice.DataRows.Clear()
                ' Each column is copied by position, so the row mirrors the column order of
                ' SafeGetList. CellClick reads item 0 as the id, item 1 as the name and item 2 as
                ' the storage path.
                For Each drw In clsSettings.SafeGetList.Rows 'Write Databases out
                    rowT = New Resco.Controls.Row(0, 0, 5)
                    For indx = 0 To drw.ItemArray.Length - 1
                        rowT.Item(indx) = drw.Item(indx)
                    Next
                    ' Item 3 is then overwritten with a 0/1 flag from Encrypted, so any nonzero
                    ' value shows as 1. The Edit cell turns this flag into the checkbox state.
                    If Not drw.Item("Encrypted") = 0 Then
                        rowT.Item(3) = 1
                    Else
                        rowT.Item(3) = 0
                    End If
                    Me.ladvChoice.DataRows.Add(rowT)
                Next
            'Card
            Case CHOICETYPE.Card
                Dim drw As DataRow
                Dim rowT As Resco.Controls.Row
                Dim intIcon As Integer
                'Change Header
                Me.lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_Cards")
                Me.ladvChoice.DataRows.Clear()
                CType(Me.ladvChoice.Templates(0).CellTemplates(0), ImageCell).ImageList = frmLogIn.limgIcons
                CType(Me.ladvChoice.Templates(1).CellTemplates(0), ImageCell).ImageList = frmLogIn.limgIcons
                CType(Me.ladvChoice.Templates(0).CellTemplates(5), ImageCell).ImageList = frmLogIn.limgSmall
                For Each drw In clsSettings.CardsGetList.Rows 'Write cards out
                    ' Cards whose Standard column is 1 are built as Row(1, 1, 4) instead of Row(0,
                    ' 0, 5), and CellClick refuses Edit and Delete on rows whose TemplateIndex is
                    ' 1. Only the other cards get 9 in item 4.
                    If CType(drw.Item("Standard"), Integer) = 1 Then
                        rowT = New Resco.Controls.Row(1, 1, 4)
                    Else
                        rowT = New Resco.Controls.Row(0, 0, 5)
                        rowT.Item(4) = 9
                    End If
                    ' htIcons is looked up with the stored Icon value converted to a string; the
                    ' resulting image index is kept in item 3.
                    intIcon = CType(frmLogIn.htIcons((drw.Item("Icon")).ToString), Integer)
                    rowT.Item(3) = intIcon
                    ' The card name in item 1 is the key that CellClick later uses for select,
                    ' copy, edit and delete.
                    rowT.Item(1) = drw.Item("Name")
                    ' Example: a FieldCount of 6 gives the localized dtvCardscbxFields text
                    ' followed by " 6".
                    rowT.Item(2) = intLT.getMessage("dtvCardscbxFields") & " " & drw.Item("FieldCount")
                    Me.ladvChoice.DataRows.Add(rowT)
                Next
            'File
            Case CHOICETYPE.File
                Dim drw As DataRow
                Dim rowT As Resco.Controls.Row
                'Change Header
                Me.lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_File")
                Me.ladvChoice.DataRows.Clear()
                CType(Me.ladvChoice.Templates(0).CellTemplates(5), ImageCell).ImageList = frmLogIn.limgSmall
                For Each drw In clsSafe.FileList.Rows 'Writes Data out
                    ' Items for files and notes: 0 ID, 1 Name, 2 text, 3 and 4 image indices, 5
                    ' Type, 6 CheckOut. CellClick reads items 5 and 6 to decide what the Start
                    ' cell does.
                    rowT = New Resco.Controls.Row(0, 0, 7)
                    rowT.Item(0) = drw.Item("ID")
                    rowT.Item(1) = drw.Item("Name")
                    ' Type 0 is a stored file, whose item 2 holds the path, a line break and the
                    ' description; CellClick recovers the path as the text before that break.
                    ' Types 1 and 2 show only the description, and CellClick treats them as a
                    ' signature and a voice record.
                    Select Case drw.Item("Type")
                        Case 0
                            rowT.Item(2) = drw.Item("Path") & vbCrLf & drw.Item("Description")
                            rowT.Item(3) = 2
                            ' Item 4 becomes 11 while CheckOut is 0 and 12 otherwise. CheckOut
                            ' itself is copied to item 6 only for type 0, and only type 0 rows
                            ' ever read it.
                            If drw.Item("CheckOut") = 0 Then
                                rowT.Item(4) = 11
                            Else
                                rowT.Item(4) = 12
                            End If
                            rowT.Item(6) = drw.Item("CheckOut")
                        Case 1
                            rowT.Item(2) = drw.Item("Description")
                            rowT.Item(3) = 3
                            rowT.Item(4) = 14
                        Case 2
                            rowT.Item(2) = drw.Item("Description")
                            rowT.Item(3) = 3
                            rowT.Item(4) = 13
                    End Select
                    rowT.Item(5) = drw.Item("Type")
                    Me.ladvChoice.DataRows.Add(rowT)
                Next
                ' The player is made on the first load of the file list and kept on reloads, so a
                ' voice note still playing can be stopped. Only this mode creates it, so the other
                ' modes leave plrWave as Nothing.
                If plrWave Is Nothing Then plrWave = New Player
            'Category
            Case CHOICETYPE.Category
                Dim drw As DataRow
                Dim rowT As Resco.Controls.Row
                Dim intIcon As Integer
                'Change Header
                Me.lblChoiceHeader.Text = intLT.getMessage("lblChoiceHeader_Category")
                Me.ladvChoice.DataRows.Clear()
                CType(Me.ladvChoice.Templates(0).CellTemplates(0), ImageCell).ImageList = frmLogIn.limgIcons
                ' Rows of CategoryListFull are read by column name, except for the ItemCount call,
                ' which gets the first column.
                For Each drw In clsSafe.CategoryListFull.Rows 'Write categories out
                    rowT = New Resco.Controls.Row(0, 0, 6)
                    intIcon = frmLogIn.htIcons(drw("Icon").ToString)
                    rowT.Item(3) = intIcon
                    ' Item 5 keeps the Image object itself rather than an index, so selecting the
                    ' category can hand it back through imgIcon.
                    rowT.Item(5) = frmLogIn.limgIcons.Images(intIcon)
                    rowT.Item(0) = drw.Item("ID")
                    rowT.Item(1) = drw.Item("Name")
                    rowT.Item(2) = drw.Item("Description")
                    With rowT
                        ' The record count is always shown: alone when Description is empty,
                        ' otherwise on a new line after it. Example: description "Bank" with
                        ' ItemCount 4 gives "Bank", a line break, then the lblRecords text and "
                        ' 4".
                        If .Item(2) = "" Then
                            .Item(2) = intLT.getMessage("lblRecords") & " " & clsSafe.ItemCount(drw.Item(0))
                        Else
                            .Item(2) = .Item(2) & vbCrLf & intLT.getMessage("lblRecords") & " " & clsSafe.ItemCount(drw.Item(0))
                        End If
                    End With
                    ' CardDefault is only stored in item 4; nothing in this form reads it back.
                    rowT.Item(4) = drw.Item("CardDefault")
                    Me.ladvChoice.DataRows.Add(rowT)
                Next
        End Select
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region

#Region "ListControls"
#Region "Toolbar Commands"
    'Toolbar Commands
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' Closes the dialog with Cancel, with the same effect as the toolbar Back button.
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Same add flow as the ADD toolbar button: license limits are checked first, then a child form
    ''' opens modally, then LoadData runs if that form returns OK.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Select Case Choice
            Case CHOICETYPE.Database
                If Not License.REGISTERED AndAlso clsSettings.SafeGetList.Rows.Count > 1 Then
                    Windows.Forms.Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, 0)
                If frmDB.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                frmDB.Dispose()
            Case CHOICETYPE.Card
                If clsSafe.SAFE Then
                    frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, "")
                Else
                    frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, "")
                End If
                If frmCards.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                frmCards.Dispose()
            Case CHOICETYPE.File
                If Not License.REGISTERED AndAlso clsSafe.FileCount > 0 Then
                    Windows.Forms.Cursor.Current = Cursors.Default
                    MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If clsSafe.SAFE Then
                    frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, False, 0)
                Else
                    frmFile = New frm_File(TBARTYPE.CANCELOKHELP, False, 0)
                End If
                If frmFile.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                frmFile.Dispose()
            Case CHOICETYPE.Category
                If clsSafe.SAFE Then
                    frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, 0)
                Else
                    frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, 0)
                End If
                If frmCategory.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                frmCategory.Dispose()
        End Select
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' This button is only shown in Database mode. Unlike adding, opening an existing database
    ''' requires a registered copy in every case, with no count allowance.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOpen.Click
        If License.REGISTERED = False Then
            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered2"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        frmDBAdd = New frm_DBAdd(TBARTYPE.CANCELOKHELP)
        If frmDBAdd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' boolFirstRunStep2 is cleared only after a successful open, before the list reloads.
            boolFirstRunStep2 = False
            LoadData()
        End If
        frmDBAdd.Dispose()
    End Sub
#End Region

#Region "LargeAdvancedList"
    'List CellClick
    Private Sub ladvChoice_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvChoice.CellClick
        ' The clicked cell decides the action, and each cell index means something different per
        ' mode. All values used here come from the row items that LoadData placed.
        Select Case Choice
            Case CHOICETYPE.Database
                Select Case e.CellIndex
                    Case 0, 1 'Database name
                        ' Cells 0 and 1 activate the database by its id. The dialog closes with
                        ' Yes only if SafeSetActive returns True; otherwise it stays open.
                        If clsSettings.SafeSetActive(e.DataRow.Item(0)) Then Me.DialogResult = Windows.Forms.DialogResult.Yes
                    Case 2 'Edit
                        Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        ' The edit form is built with the row's id and then prefilled from the
                        ' row: the name from item 1, the encrypted flag from item 3 and the
                        ' storage from item 2.
                        frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, e.DataRow.Item(0))
                        frmDB.dtvDB.Items("dtvtxtName").Text = e.DataRow.Item(1)
                        CType(frmDB.dtvDB.Items("dtvchkSafe"), Resco.Controls.ItemCheckBox).CheckState = IIf(CBool(e.DataRow.Item(3)), CheckState.Checked, CheckState.Unchecked)
                        ' The storage entry is the first folder of the stored path with a leading
                        ' backslash. For example, "\Storage Card\safe.sdf" splits into "",
                        ' "Storage Card" and "safe.sdf", giving "\Storage Card". This relies on
                        ' the path starting with a backslash.
                        CType(frmDB.dtvDB.Items("dtvcbxStorage"), Resco.Controls.ItemComboBox).SelectedItem = "\" & e.DataRow.Item(2).ToString.Split("\")(1)
                        If frmDB.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        frmDB.Dispose()
                    Case 3 'Delete
                        ' Asks Yes/No/Cancel with Cancel as the default. Yes calls SafeDelete with
                        ' True and the stored path, and No calls it with False and an empty path.
                        ' Either one reloads on success or shows msgErr_TryAgain on failure.
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteDatabaseFile"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                            Case Windows.Forms.DialogResult.Cancel
                                Exit Sub
                            Case Windows.Forms.DialogResult.Yes
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                If clsSettings.SafeDelete(e.DataRow.Item(0), True, e.DataRow.Item(2)) Then
                                    LoadData()
                                Else
                                    Windows.Forms.Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                            Case Windows.Forms.DialogResult.No
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                If clsSettings.SafeDelete(e.DataRow.Item(0), False, "") Then
                                    LoadData()
                                Else
                                    Windows.Forms.Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                        End Select
                        Windows.Forms.Cursor.Current = Cursors.Default
                End Select
            Case CHOICETYPE.Card
                Select Case e.CellIndex
                    Case 0, 1 'Name
                        ' The card name is returned in strID only when the form was opened with
                        ' DoSelect True.
                        If bSelect Then
                            strID = e.DataRow.Item(1)
                            Me.DialogResult = Windows.Forms.DialogResult.Yes
                        End If
                    Case 5 'Copy
                        Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        ' A failed copy only plays the disabled sound; a successful one reloads so
                        ' that the copy appears.
                        If Not clsSettings.CardCopyCard(e.DataRow.Item(1).ToString) Then
                            SoundHint(SOUNDTYPE.DISABLED)
                        Else
                            LoadData()
                        End If
                        Windows.Forms.Cursor.Current = Cursors.Default
                    Case 2 'Edit
                        ' Rows of template 1, which LoadData builds for standard cards, ignore
                        ' Edit and Delete clicks.
                        If Me.ladvChoice.DataRows(e.RowIndex).TemplateIndex = 1 Then Exit Sub
                        Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, e.DataRow.Item(1))
                        Else
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, e.DataRow.Item(1))
                        End If
                        If frmCards.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        frmCards.Dispose()
                    Case 3 'Delete
                        If Me.ladvChoice.DataRows(e.RowIndex).TemplateIndex = 1 Then Exit Sub
                        ' Card deletion asks OK/Cancel with Cancel as the default, and passes the
                        ' card name as the key.
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteCard"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            Case Windows.Forms.DialogResult.Cancel
                                Exit Sub
                            Case Windows.Forms.DialogResult.OK
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                If clsSettings.CardsDeleteCard(e.DataRow.Item(1)) Then
                                    LoadData()
                                Else
                                    Windows.Forms.Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                        End Select
                End Select
            Case CHOICETYPE.Category
                Select Case e.CellIndex
                    Case 0, 1 'Select
                        ' The category is returned only if CategorySetActive succeeds: iID from
                        ' item 0, the name from item 1 and the Image from item 5.
                        If clsSafe.CategorySetActive(e.DataRow.Item(0)) Then
                            iID = e.DataRow.Item(0)
                            strID = e.DataRow.Item(1)
                            imgIcon = e.DataRow.Item(5)
                            Me.DialogResult = Windows.Forms.DialogResult.Yes
                        End If
                    Case 2 'Edit
                        If clsSafe.SAFE Then
                            ' Edit passes True and the row's ID here, where Add passes False and
                            ' 0.
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, True, e.DataRow.Item(0))
                        Else
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, True, e.DataRow.Item(0))
                        End If
                        If frmCategory.ShowDialog = Windows.Forms.DialogResult.OK Then LoadData()
                        frmCategory.Dispose()
                    Case 3 'Delete
                        Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteCategory"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                            Case Windows.Forms.DialogResult.Cancel
                                Exit Sub
                            Case Windows.Forms.DialogResult.OK
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                ' CategoryDelete gets the ID, True and 0. After a successful
                                ' delete strID is cleared, so it no longer holds a name from this
                                ' list.
                                If Not clsSafe.CategoryDelete(e.DataRow.Item(0), True, 0) Then
                                    Windows.Forms.Cursor.Current = Cursors.Default
                                    MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                Else
                                    LoadData()
                                    strID = ""
                                End If
                        End Select
                End Select
            Case CHOICETYPE.File
                Select Case e.CellIndex
                    ' Cell 5 starts the item according to the Type stored in item 5.
                    Case 5 'Start
                        Select Case e.DataRow.Item(5)
                            Case 0 'File
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                ' Item 6 is the CheckOut value: 0 checks the file out, and 1
                                ' checks it back in.
                                Select Case e.DataRow.Item(6)
                                    Case 0
                                        ' The stored path is the text before the line break in
                                        ' item 2. Its folder is found by removing the last segment
                                        ' after splitting on backslash or slash, then trimming
                                        ' trailing separators; for example, "\My Documents\a.txt"
                                        ' gives "\My Documents". If a file already exists at the
                                        ' path, or that folder is missing, the user must choose a
                                        ' new location. Otherwise the file is checked out to the
                                        ' stored path directly.
                                        If File.Exists(e.DataRow.Item(2).ToString.Split(vbCrLf)(0)) Or Not Directory.Exists(e.DataRow.Item(2).ToString.Split(vbCrLf)(0).Replace(e.DataRow.Item(2).ToString.Split(vbCrLf)(0).Split("\"c, "/"c)(e.DataRow.Item(2).ToString.Split(vbCrLf)(0).Split("\"c, "/"c).Length - 1), "").TrimEnd("\"c, "/"c)) Then
                                            Windows.Forms.Cursor.Current = Cursors.Default
                                            MessageBox.Show(intLT.getMessage("msgInf_FileFolder"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                            Dim sfdSave As New SaveFileDialog
                                            sfdSave.FileName = e.DataRow.Item(2).ToString.Split(vbCrLf)(0)
                                            ' The filter is built from the text after the last dot
                                            ' in the name, so "a.txt" gives "txt|*.txt".
                                            sfdSave.Filter = sfdSave.FileName.Split(".")(sfdSave.FileName.Split(".").Length - 1).Replace(".", "") & "|*." & sfdSave.FileName.Split(".")(sfdSave.FileName.Split(".").Length - 1).Replace(".", "")
                                            ' The save dialog repeats until the user cancels or
                                            ' FileEditPath accepts the new path. Any file already
                                            ' at the chosen name is deleted first. When a path is
                                            ' rejected, the disabled sound plays and the dialog
                                            ' reopens.
                                            While sfdSave.ShowDialog = Windows.Forms.DialogResult.OK
                                                If File.Exists(sfdSave.FileName) Then File.Delete(sfdSave.FileName)
                                                If clsSafe.FileEditPath(e.DataRow.Item(0), sfdSave.FileName) Then
                                                    ' The file is checked out only after its stored path
                                                    ' has changed. The user may then open it, and the
                                                    ' list reloads to show the new CheckOut state.
                                                    If clsSafe.FileCheckOut(e.DataRow.Item(0)) Then
                                                        If MessageBox.Show(String.Format(intLT.getMessage("msgInf_FileCheckedOut"), sfdSave.FileName), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then OpenNETCF.Diagnostics.Process.Start(sfdSave.FileName, "")
                                                        LoadData()
                                                    End If
                                                    Exit While
                                                Else
                                                    SoundHint(SOUNDTYPE.DISABLED)
                                                End If
                                            End While
                                        Else
                                            If clsSafe.FileCheckOut(e.DataRow.Item(0)) Then
                                                If MessageBox.Show(String.Format(intLT.getMessage("msgInf_FileCheckedOut"), e.DataRow.Item(2).ToString.Split(vbCrLf)(0)), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then OpenNETCF.Diagnostics.Process.Start(e.DataRow.Item(2).ToString.Split(vbCrLf)(0), "")
                                                LoadData()
                                            End If
                                        End If
                                    Case 1
                                        ' Check-in runs only when the file still exists at its
                                        ' stored path; otherwise the disabled sound plays and
                                        ' nothing changes.
                                        If File.Exists(e.DataRow.Item(2).ToString.Split(vbCrLf)(0)) Then
                                            SoundHint(SOUNDTYPE.MENUOPEN)
                                            If clsSafe.FileCheckIn(e.DataRow.Item(0)) Then LoadData()
                                        Else
                                            SoundHint(SOUNDTYPE.DISABLED)
                                        End If
                                End Select
                            Case 1 'Signature
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                SoundHint(SOUNDTYPE.MENUOPEN)
                                If clsSafe.SAFE Then
                                    frmSignature = New frm_Signature(TBARTYPE.BACKHELPLOCK, False, True)
                                Else
                                    frmSignature = New frm_Signature(TBARTYPE.BACKHELP, False, True)
                                End If
                                ' The signature bytes come from the FileData column returned by
                                ' FileLoad. They are written into the form's stMem before
                                ' ShowDialog, so the form has them when it opens.
                                Dim bytImage() As Byte = CType(clsSafe.FileLoad(e.DataRow.Item(0)).Item("FileData"), Byte())
                                frmSignature.stMem.Write(bytImage, 0, bytImage.Length)
                                frmSignature.ShowDialog()
                                frmSignature.Dispose()
                            Case 2 'Voice Record 
                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                ' Plays or stops the voice note as a toggle. plrWave is always set
                                ' here, because this branch only runs in File mode, where LoadData
                                ' creates it. The note is played from a MemoryStream over the
                                ' FileData bytes.
                                If Not plrWave.Playing Then
                                    Dim memStream As New MemoryStream(CType(clsSafe.FileLoad(e.DataRow.Item(0)).Item("FileData"), Byte()))
                                    SoundHint(SOUNDTYPE.RECBEGIN)
                                    plrWave.Play(memStream)
                                Else
                                    plrWave.Stop()
                                    SoundHint(SOUNDTYPE.RECEND)
                                End If
                        End Select
                    Case 2 'Edit
                        Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, True, e.DataRow.Item(0))
                        Else
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELP, True, e.DataRow.Item(0))
                        End If
                        ' Any playing voice note is stopped before the edit form opens. Exceptions
                        ' from the edit dialog are caught and ignored, and the form is disposed
                        ' either way.
                        plrWave.Stop()
                        Try
                            If frmFile.ShowDialog() = Windows.Forms.DialogResult.OK Then LoadData()
                        Catch ex As Exception
                        End Try
                        frmFile.Dispose()
                    Case 3 'Delete or Restore
                        ' Type 0 files get a three-way question. Yes calls FileDeleteFile with
                        ' True after handling any file already at the stored path, No calls it
                        ' with False, and Cancel does nothing.
                        If e.DataRow.Item(5) = 0 Then 'File
                            Select Case MessageBox.Show(intLT.getMessage("msgQ_RestoreFile"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                Case Windows.Forms.DialogResult.Yes
                                    ' If a file already exists at the stored path, the user either
                                    ' lets it be deleted first or aborts the whole action.
                                    If File.Exists(e.DataRow.Item(2).ToString.Split(vbCrLf)(0)) Then
                                        Select Case MessageBox.Show(intLT.getMessage("msgQ_FileExists"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                            Case Windows.Forms.DialogResult.Yes
                                                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                                File.Delete(e.DataRow.Item(2).ToString.Split(vbCrLf)(0))
                                            Case Windows.Forms.DialogResult.No
                                                Exit Sub
                                        End Select
                                    End If
                                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                    ' A failed FileDeleteFile leaves the list unchanged and shows
                                    ' msgErr_TryAgain; success reloads the list.
                                    If Not clsSafe.FileDeleteFile(e.DataRow.Item(0), True) Then
                                        Windows.Forms.Cursor.Current = Cursors.Default
                                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        Exit Sub
                                    Else
                                        LoadData()
                                    End If
                                Case Windows.Forms.DialogResult.No
                                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                    If Not clsSafe.FileDeleteFile(e.DataRow.Item(0), False) Then
                                        Windows.Forms.Cursor.Current = Cursors.Default
                                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        Exit Sub
                                    Else
                                        LoadData()
                                    End If
                                Case Windows.Forms.DialogResult.Cancel
                                    Exit Sub
                            End Select
                        Else 'Note
                            ' Signatures and voice notes are removed with FileDeleteNote after an
                            ' OK/Cancel question that defaults to Cancel.
                            Select Case MessageBox.Show(intLT.getMessage("msgQ_DeleteNote"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                                Case Windows.Forms.DialogResult.OK
                                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                    If Not clsSafe.FileDeleteNote(e.DataRow.Item(0)) Then
                                        Windows.Forms.Cursor.Current = Cursors.Default
                                        MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        Exit Sub
                                    Else
                                        LoadData()
                                    End If
                                Case Windows.Forms.DialogResult.Cancel
                                    Exit Sub
                            End Select
                        End If
                End Select
        End Select
        ' Normal cursor for every path that did not exit early.
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region
#End Region

#Region "Closing"
    ''' <summary>
    ''' Stops any playing voice note, then refuses to close while clsSafe.LOCKED is set, playing the
    ''' disabled sound instead. The player is checked for Nothing because only File mode creates it.
    ''' </summary>
    Private Sub frm_Choice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not plrWave Is Nothing Then If plrWave.Playing Then plrWave.Stop()
        If Not (clsSafe Is Nothing) Then
            If clsSafe.LOCKED Then
                SoundHint(SOUNDTYPE.DISABLED)
                e.Cancel = True
            End If
        End If
    End Sub
#End Region


End Class
