Imports OpenNETCF.Windows.Forms
Imports Resco.Controls

''' <summary>
''' Shows one record as a list of labelled fields: a card row supplies the field count and each
''' field's label and type code, and a data row supplies the values under matching FieldNN columns.
''' The constructor stores both rows. On Load the form attaches image lists, enlarges fonts, applies
''' colours, removes the lock icon when clsSafe.SAFE is False and then builds one list row per
''' field. Each type code picks a row template by index, and the click handlers later tell rows
''' apart by template name and act on the tapped cell index. Raising Locked closes the form with its
''' list hidden.
''' </summary>
Public Class frm_Details

#Region "Variables"

    ''' <summary>
    ''' Created in Load around this form instance; nothing else here reads it.
    ''' </summary>
    Dim clsFS As clsFullScreen
    ''' <summary>
    ''' Used only by the URL row click, to start the browser with the stored address.
    ''' </summary>
    Dim clsHelper As New int_pW_Helper

    ' Data Row for Data to Display
    Dim drowData As DataRow
    ''' <summary>
    ''' Card row: holds FieldCount and, for each field, a TypeNN code and a FieldNN label. Its
    ''' FieldNN columns line up with the value columns in drowData.
    ''' </summary>
    Dim drowCard As DataRow

#End Region

#Region "Constructor"

    ''' <summary>
    ''' On its own this leaves both rows Nothing, and LoadData would then fail on drowCard, so the
    ''' form only works when built through the overload below.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Only stores the rows; nothing reads them until Load calls LoadData.
    ''' </summary>
    Friend Sub New(ByVal Data As DataRow, ByVal Card As DataRow)
        Me.New()

        drowData = Data
        drowCard = Card
    End Sub

#End Region

#Region "Form Base"

    Private Sub frm_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clsFS = New clsFullScreen(Me)

        'Handler fo Locked
        AddHandler Locked, AddressOf LockScreen

        'Set Imagelist
        CType(ladvDetails.Templates(0).CellTemplates(0), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(0).CellTemplates(1), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(0).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        ' InitializeComponent leaves every ImageList Nothing, so the fixed ImageIndex values only
        ' show once these are set. In templates 1 to 5, cell 2 is the copy or web icon.
        CType(ladvDetails.Templates(1).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(2).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(3).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(4).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall
        CType(ladvDetails.Templates(5).CellTemplates(2), ImageCell).ImageList = frmLogIn.limgSmall

        'Set Font Size
        CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(1).CellTemplates(0), TextCell).TextFont.Style)
        ' Each name and value cell in templates 1 to 5 keeps its face and style and gets its size
        ' plus clsSettings.FONTSIZE. With FONTSIZE 2, a 9 pt value becomes 11 pt and a 12 pt one
        ' 14 pt. The footer text is not changed.
        CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(1).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(2).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(2).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(3).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(3).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(4).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(4).CellTemplates(1), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont = New Font(CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont.Name, CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(5).CellTemplates(0), TextCell).TextFont.Style)
        CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont = New Font(CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont.Name, CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont.Size + clsSettings.FONTSIZE, CType(ladvDetails.Templates(5).CellTemplates(1), TextCell).TextFont.Style)

        'Load Data
        LoadColors()
        ' Drops footer cell 2, the lock icon, after its ImageList was set, leaving only back and
        ' help. FooterClick checks SAFE again before locking.
        If Not clsSafe.SAFE Then ladvDetails.Templates(0).CellTemplates.Remove(ladvDetails.Templates(0).CellTemplates(2))
        LoadData()

        'Cursor auf default
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Hides the list, then sets DialogResult, which closes the form when it is shown modally. Any
    ''' error is swallowed.
    ''' </summary>
    Private Sub LockScreen()
        Try
            Me.WindowState = FormWindowState.Normal
            Me.ladvDetails.Visible = False
            DialogResult = Windows.Forms.DialogResult.OK
        Catch : End Try
    End Sub


#End Region

#Region "Design"

    ''' <summary>
    ''' Template 0, the footer, keeps its LightGray from InitializeComponent. The list and the five
    ''' field templates take the selected colour, and the form and panel take the background colour.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlDetails.BackColor = wkBackColor

        Me.ladvDetails.BackColor = wkSelectedColor

        Me.ladvDetails.Templates(1).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(2).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(3).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(4).BackColor = wkSelectedColor
        Me.ladvDetails.Templates(5).BackColor = wkSelectedColor

    End Sub


#End Region

#Region "Data"

    ''' <summary>
    ''' The Clear rebuilds the list from scratch, so running this again does not double the rows.
    ''' </summary>
    Private Sub LoadData()

        Me.ladvDetails.DataRows.Clear()
        ' Column names are padded to two digits, so i = 3 reads Type03 and Field03; from i = 100
        ' on, the padding adds nothing. A FieldCount of 0 leaves the list empty.
        For i As Integer = 0 To CInt(drowCard.Item("FieldCount")) - 1
            Dim drowRow As Row
            ' Type code n uses template n + 1: 0 Standard, 1 Multiline, 2 Value, 3 URL, 4
            ' Password. The third Row argument matches the number of values filled in. The label
            ' gets a trailing colon.
            Select Case drowCard.Item("Type" & i.ToString.PadLeft(2, "0"c))
                Case 0
                    drowRow = New Row(1, 1, 2)
                    drowRow(0) = drowCard.Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                    drowRow(1) = drowData.Item("Field" & i.ToString.PadLeft(2, "0"c))
                Case 1
                    drowRow = New Row(2, 2, 2)
                    drowRow(0) = drowCard.Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                    drowRow(1) = drowData.Item("Field" & i.ToString.PadLeft(2, "0"c))
                Case 2
                    drowRow = New Row(3, 3, 2)
                    drowRow(0) = drowCard.Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                    drowRow(1) = drowData.Item("Field" & i.ToString.PadLeft(2, "0"c))
                Case 3
                    drowRow = New Row(4, 4, 2)
                    drowRow(0) = drowCard.Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                    drowRow(1) = drowData.Item("Field" & i.ToString.PadLeft(2, "0"c))
                Case 4
                    drowRow = New Row(5, 5, 3)
                    drowRow(0) = drowCard.Item("Field" & i.ToString.PadLeft(2, "0"c)) & ":"
                    drowRow(1) = drowData.Item("Field" & i.ToString.PadLeft(2, "0"c))
                    ' PasswordRow's value cell reads column 2, so this masked copy is what is
                    ' shown: one asterisk per character, so "abc12" shows as "*****" while column
                    ' 1 keeps the clear text.
                    drowRow(2) = "".PadLeft(drowRow(1).ToString.Length, "*"c)
            End Select
            Me.ladvDetails.DataRows.Add(drowRow)

        Next

    End Sub

#End Region

#Region "Events"

#Region "Click"

    ' Event Single Click
    Private Sub ladvDetails_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvDetails.CellClick
        ' Rows are told apart by template name. Cell index 2 is the icon cell in every field
        ' template.
        Select Case e.DataRow.Template.Name
            Case "StandardRow", "MultilineRow", "ValueRow"
                Select Case e.CellIndex
                    Case 2
                        If e.DataRow(1).ToString <> "" Then
                            ' Copies column 1, the stored value. An empty value copies nothing and
                            ' only plays the disabled sound.
                            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                            SoundHint(SOUNDTYPE.MENUOPEN)
                        Else : SoundHint(SOUNDTYPE.DISABLED)
                        End If
                End Select

            Case "URLRow"
                Select Case e.CellIndex
                    Case 2
                        If e.DataRow(1).ToString <> "" Then
                            ' Starts iexplore.exe with the stored text as its argument; no sound
                            ' plays on this path.
                            clsHelper.Execute("iexplore.exe", e.DataRow(1).ToString)
                        Else : SoundHint(SOUNDTYPE.DISABLED)
                        End If
                End Select

            Case "PasswordRow"
                Select Case e.CellIndex
                    Case 2
                        If e.DataRow(1).ToString <> "" Then
                            ' Copies the clear text from column 1 even while the display shows
                            ' asterisks.
                            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                            SoundHint(SOUNDTYPE.MENUOPEN)
                        Else : SoundHint(SOUNDTYPE.DISABLED)
                        End If

                    Case 1
                        ' Tapping the value cell toggles column 2: if it already equals the clear
                        ' text, it is masked again, otherwise it is revealed. With an empty value
                        ' both sides are empty, so the tap changes nothing.
                        If e.DataRow(2).ToString = e.DataRow(1).ToString Then
                            e.DataRow(2) = "".PadLeft(e.DataRow(1).ToString.Length, "*"c)
                        Else
                            e.DataRow(2) = e.DataRow(1).ToString
                        End If
                End Select

        End Select
    End Sub

    Private Sub ladvDetails_FooterClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvDetails.FooterClick
        ' Only row index -2 is acted on. Cell indices follow the footer template order: back,
        ' help, lock.
        Select Case e.RowIndex
            Case -2
                Select Case e.CellIndex
                    Case 0
                        Me.DialogResult = Windows.Forms.DialogResult.OK

                    Case 1
                        Cursor.Current = Cursors.WaitCursor
                        SoundHint(SOUNDTYPE.MENUOPEN)
                        ' The window is set to Normal while help is shown and maximized
                        ' afterwards, whatever its earlier state.
                        Me.WindowState = FormWindowState.Normal
                        ' Help_cmdLock and the BACKHELPLOCK toolbar are added only when the lock
                        ' icon exists, which matches the removal in Load.
                        If clsSafe.SAFE Then
                            ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", New String() {"Help_Details1", "Help_Details2", "Help_Details3", "Help_Details4", "Help_cmdBack", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                        Else
                            ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", New String() {"Help_Details1", "Help_Details2", "Help_Details3", "Help_Details4", "Help_cmdBack", "Help_cmdHelp"}, False, False)
                        End If
                        Me.WindowState = FormWindowState.Maximized

                    Case 2
                        ' SAFE guards this case too, although Load already removes cell 2 when
                        ' SAFE is False.
                        If clsSafe.SAFE Then
                            modMain.Lock()
                        End If
                End Select
        End Select

    End Sub

#End Region

#End Region

End Class
