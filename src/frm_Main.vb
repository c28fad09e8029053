' Runs the main window: a list of the records in the current category, a popup menu, a top toolbar
' and three buttons that open the category chooser, a new-record dialog and the file chooser. Load
' wires the lock events, styles the list templates, and sets texts, colors and toolbar. It then
' lists the active category through LoadData. iCategoryID and strCategoryName hold the current
' category; the record commands read them and ResetData clears them. Tapping a record header
' expands it in place with OpenRecord, inserting value and password rows below it, and CloseRecord
' removes them again. Each command opens a modal dialog whose toolbar type depends on
' clsSafe.SAFE, disposes it, and reloads the list only when the dialog returns OK.
Option Explicit On

Imports OpenNETCF.Windows.Forms.ButtonEx
Imports OpenNETCF.Drawing.ContentAlignment
Imports Microsoft.WindowsCE.Forms
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.Common
Imports Resco.Controls.AdvancedList
Imports OpenNETCF.Windows.Forms
Imports System.Drawing
Imports OpenNETCF
Imports System

Public Class frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toolbar layout handed to FillToolBar during Load; it keeps the enum's default value when the
    ''' parameterless constructor is used.
    ''' </summary>
    Private ToolBarType As TBARTYPE

    ''' <summary>
    ''' Helper used once in Load to fill the category icon list on frmLogIn.
    ''' </summary>
    Private clsHelper As New int_pW_Helper

    ''' <summary>
    ''' Each dialog field is assigned a new instance per command, shown modally and disposed right
    ''' after, so none of them holds a live form between clicks.
    ''' </summary>
    Private frmChoice As frm_Choice
    Private frmInfo As frm_Info
    Private frmCards As frm_Cards
    Private frmCardImEx As frm_CardImEx
    Private frmCategory As frm_Category
    Private frmPassword As frm_Password
    Private frmItem As frm_Item
    Private frmDetails As frm_Details
    Private frmFile As frm_File
    Private frmImEx As frm_ImEx
    Private frmPWGen As frm_PWGen

    ''' <summary>
    ''' Current category ID; 0 after ResetData, and any value below 1 makes both new-record paths
    ''' open the category chooser instead of the record dialog.
    ''' </summary>
    Private iCategoryID As Integer

    ''' <summary>
    ''' Safe name shown at the start of the header label; this form only reads it, so it must be set
    ''' before Load runs for the header to show it.
    ''' </summary>
    Public strSafeName As String
    ''' <summary>
    ''' Current category name; empty means no category, and the header then shows only strSafeName.
    ''' </summary>
    Private strCategoryName As String

    ''' <summary>
    ''' Designer constructor; InitializeComponent has to run before any handler touches the
    ''' controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
    End Sub

    ''' <summary>
    ''' Chains to the designer constructor first so the controls exist, then stores the toolbar
    ''' layout that Load passes to FillToolBar.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub


    ''' <summary>
    ''' Builds the window in a fixed order: control images and fonts, texts, colors, toolbar, icons,
    ''' then the first data load, and the header only after the category name is known, with the
    ''' wait cursor shown until the end.
    ''' </summary>
    Private Sub frm_Main_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Cursor.Current = Cursors.WaitCursor

        ' Handle die Locked Events vom Frame
        AddHandler Locked, AddressOf LockScreen
        ' Locked hides pnlMain and UnLocked shows it again, so the record list is out of view
        ' while the program is locked.
        AddHandler UnLocked, AddressOf UnlockScreen

        ' Assign small images
        cmdCategory.Image = frmLogIn.limgSmall.Images(29)
        ' Button images come from the shared small image list on frmLogIn, except cmdFile, which
        ' uses this form's own large list.
        cmdRecord.Image = frmLogIn.limgSmall.Images(18)
        cmdFile.Image = limgLarge.Images(12)
        ' Setze den Layout direkt
        cmdCategory.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        cmdCategory.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        cmdRecord.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        cmdFile.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter

        ' Image cells of all four list templates draw from frmLogIn.limgSmall, the same list the
        ' button images above come from.
        DirectCast(ladvMain.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(0).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(0).CellTemplates(3), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(0).CellTemplates(4), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(1).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(1).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(1).CellTemplates(3), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(1).CellTemplates(4), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(2).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall
        DirectCast(ladvMain.Templates(3).CellTemplates(2), Resco.Controls.ImageCell).ImageList = frmLogIn.limgSmall

        ' Load cell font
        DirectCast(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont _
            = New Font(DirectCast(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, _
                       DirectCast(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + clsSettings.FONTSIZE, _
                       DirectCast(ladvMain.Templates(0).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)
        ' Each text cell font is rebuilt from its designer font with clsSettings.FONTSIZE added to
        ' the size, keeping name and style; a 9 pt cell with FONTSIZE 2 becomes 11 pt. The
        ' statement above does the same for template 0, and the ones below for the value and
        ' password templates.
        DirectCast(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont _
            = New Font(DirectCast(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, _
                       DirectCast(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + clsSettings.FONTSIZE, _
                       DirectCast(ladvMain.Templates(1).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)
        DirectCast(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont _
            = New Font(DirectCast(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont.Name, _
                       DirectCast(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont.Size + clsSettings.FONTSIZE, _
                       DirectCast(ladvMain.Templates(2).CellTemplates(0), Resco.Controls.TextCell).TextFont.Style)
        DirectCast(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont _
            = New Font(DirectCast(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, _
                       DirectCast(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + clsSettings.FONTSIZE, _
                       DirectCast(ladvMain.Templates(2).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)
        DirectCast(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont _
            = New Font(DirectCast(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont.Name, _
                       DirectCast(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont.Size + clsSettings.FONTSIZE, _
                       DirectCast(ladvMain.Templates(3).CellTemplates(0), Resco.Controls.TextCell).TextFont.Style)
        DirectCast(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont _
            = New Font(DirectCast(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont.Name, _
                       DirectCast(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont.Size + clsSettings.FONTSIZE, _
                       DirectCast(ladvMain.Templates(3).CellTemplates(1), Resco.Controls.TextCell).TextFont.Style)

        ' Load Langauge data
        LoadText()

        ' Load Colo
        LoadColors()

        ' Füllt die Werkzeugleiste
        FillToolBar(tbarMain, ToolBarType)
        ' The third toolbar button is visible only while clsSafe.SAFE is set, the same flag that
        ' picks the LOCK toolbar variants for every dialog.
        If clsSafe.SAFE Then
            tbarMain.Buttons(2).Visible = True
        Else
            tbarMain.Buttons(2).Visible = False
        End If

        ' Lade die Kategoriebilder
        frmLogIn.strarrIcons = clsHelper.LoadIcons(frmLogIn.limgIcons, frmLogIn.limgSmall.Images(23), frmLogIn.htIcons)

        ' Play unlock sound
        SoundHint(SOUNDTYPE.UNLOCK)

        ' Check first Run
        If boolFirstRunStep2 Then
            ' boolFirstRunStep2 is cleared before the assistant runs, so its second step is shown
            ' on one load only, whatever it returns.
            Dim cls As New cls_Assistent
            boolFirstRunStep2 = False
            ' True from the second step opens the category chooser at once, and its result decides
            ' what is listed; False loads the active category as on a normal start.
            If cls.SecondStep(frmLogIn.limgSmall, clsSafe) Then
                cmdCategory.PerformClick()
            Else
                LoadData(clsSafe.CategoryGetActive(strCategoryName))
            End If
            cls = Nothing
        Else
            ' LoadData receives the ID returned by clsSafe.CategoryGetActive, which is also handed
            ' strCategoryName; the header below reads that field afterwards.
            LoadData(clsSafe.CategoryGetActive(strCategoryName))
        End If

        ' Load category picture
        pbxCategory.Image = FakeTransparency(New Bitmap(frmLogIn.limgSmall.Images(19)), wkMenuColor)
        ' The header is "safe / category" when a category name is set, otherwise just the safe
        ' name; cmdCategory_Click and ResetData build it the same way.
        If strCategoryName <> "" Then
            lblMainHeader.Text = strSafeName & " / " & strCategoryName
        Else
            lblMainHeader.Text = strSafeName
        End If
        ' Headers longer than 30 characters are cut to 28 plus "...", so a 35-character header
        ' becomes 31 characters.
        If lblMainHeader.Text.Length > 30 Then lblMainHeader.Text = lblMainHeader.Text.Substring(0, 28) & "..."

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on the Locked event; any exception from hiding the panel is caught and ignored, so the
    ''' handler itself never throws.
    ''' </summary>
    Private Sub LockScreen()
        Try
            pnlMain.Visible = False
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UnLocked event and undoes LockScreen, with the same catch-all.
    ''' </summary>
    Private Sub UnlockScreen()
        Try
            pnlMain.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Header rows and the grid use the table header color, closed rows the table color, and both
    ''' detail templates (2 and 3) the selected color, so expanded value and password rows share one
    ''' color.
    ''' </summary>
    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        pnlMainMenu.BackColor = wkMenuColor
        pnlMainHeader.BackColor = wkMenuColor
        pnlMain.BackColor = wkBackColor
        ladvMain.BackColor = wkTableColor
        ladvMain.GridColor = wkTableHeaderColor
        ladvMain.Templates(0).BackColor = wkTableHeaderColor
        ladvMain.Templates(1).BackColor = wkTableColor
        ladvMain.Templates(2).BackColor = wkSelectedColor
        ladvMain.Templates(3).BackColor = wkSelectedColor
        cmdCategory.BackColor = wkButtonColor
        cmdRecord.BackColor = wkButtonColor
        cmdFile.BackColor = wkButtonColor
        advL_MenuSys.Templates(0).BackColor = wkMenuColor
        advL_MenuSys.GridColor = wkTableHeaderColor
    End Sub

    ''' <summary>
    ''' Captions are looked up with intLT.getMessage under keys equal to the control names;
    ''' ResetData restores the cmdCategory caption with the same key.
    ''' </summary>
    Private Sub LoadText()
        ' Language Texts
        mitNew.Text = intLT.getMessage("mitNew")
        mitProgram.Text = intLT.getMessage("mitProgram")
        mitExtras.Text = intLT.getMessage("mitExtras")
        cmdCategory.Text = intLT.getMessage("cmdCategory")
    End Sub

#Region " Menü "

    ''' <summary>
    ''' The three menu items pass menu IDs 0, 1 and 2, which setMenuList stores in the popup's Text
    ''' and advL_MenuSys_CellClick later switches on.
    ''' </summary>
    Private Sub mitNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitNew.Click
        setMenuList(0)
    End Sub

    Private Sub mitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitProgram.Click
        setMenuList(1)
    End Sub

    Private Sub mitExtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitExtras.Click
        setMenuList(2)
    End Sub

    ''' <summary>
    ''' Fills the one popup list advL_MenuSys with a menu's entries, then positions and sizes it.
    ''' The list's Text holds the ID of the open menu, so clicking the same menu item twice hides
    ''' it. Rows are inserted at index 0, so the last row added becomes row 0. The row indices that
    ''' advL_MenuSys_CellClick switches on depend on this reversed order.
    ''' </summary>
    Private Sub setMenuList(ByVal MenuID As Integer)
        Dim rowAdd As Resco.Controls.Row
        Dim ptMenuLoc As System.Drawing.Point

        ' Turns the soft input panel off before the popup is shown, if it is enabled.
        If sipMain.Enabled Then sipMain.Enabled = False

        Select Case MenuID
            Case 0
                ' Load MenuSystemNew
                ptMenuLoc = New System.Drawing.Point(2, 145)

                ' After the inserts below the order is mitNewFile at row 0, mitNewCard at 1,
                ' mitNewRecord at 2 and mitNewCategory at 3, matching the cases for menu "0" in
                ' advL_MenuSys_CellClick.
                advL_MenuSys.DataRows.Clear()

                ' Each menu row holds a number in value 0 and the localized caption in value 1.
                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 3
                rowAdd.Item(1) = intLT.getMessage("mitNewCategory")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 2
                rowAdd.Item(1) = intLT.getMessage("mitNewRecord")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 1
                rowAdd.Item(1) = intLT.getMessage("mitNewCard")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 0
                rowAdd.Item(1) = intLT.getMessage("mitNewFile")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                advL_MenuSys.Location = ptMenuLoc
                advL_MenuSys.Height = 123
                advL_MenuSys.Width = 124

            Case 1
                ' Load menuSystemProgram
                ptMenuLoc = New System.Drawing.Point(32, 84)

                ' Resulting order: mitProgramPassword 0, mitProgramCards 1, mitProgramCardImEx 2,
                ' mitProgramImEx 3, mitProgramExit 4, mitProgramQuit 5.
                advL_MenuSys.DataRows.Clear()

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 8
                rowAdd.Item(1) = intLT.getMessage("mitProgramQuit")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 7
                rowAdd.Item(1) = intLT.getMessage("mitProgramExit")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 6
                rowAdd.Item(1) = intLT.getMessage("mitProgramImEx")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 6
                rowAdd.Item(1) = intLT.getMessage("mitProgramCardImEx")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 5
                rowAdd.Item(1) = intLT.getMessage("mitProgramCards")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 4
                rowAdd.Item(1) = intLT.getMessage("mitProgramPassword")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                advL_MenuSys.Location = ptMenuLoc
                advL_MenuSys.Height = 184
                advL_MenuSys.Width = 164

            Case 2
                ' Load menuSystemExtra
                ptMenuLoc = New System.Drawing.Point(72, 177)

                ' Resulting order: mitExtrasFirstSteps 0, mitExtrasPWGen 1, and at row 2 either
                ' mitExtrasInfo or mitExtrasRegister, chosen by License.REGISTERED.
                advL_MenuSys.DataRows.Clear()

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 10
                If License.REGISTERED Then _
                    rowAdd.Item(1) = intLT.getMessage("mitExtrasInfo") _
                Else _
                    rowAdd.Item(1) = intLT.getMessage("mitExtrasRegister")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 4
                rowAdd.Item(1) = intLT.getMessage("mitExtrasPWGen")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                rowAdd = New Resco.Controls.Row(0, 0, 2)
                rowAdd.Item(0) = 9
                rowAdd.Item(1) = intLT.getMessage("mitExtrasFirstSteps")
                advL_MenuSys.DataRows.Insert(0, rowAdd)

                advL_MenuSys.Location = ptMenuLoc
                advL_MenuSys.Height = 91
                advL_MenuSys.Width = 156
        End Select

        ' The popup is brought to front and focused so that its LostFocus handler can hide it once
        ' focus moves elsewhere.
        advL_MenuSys.BringToFront()
        advL_MenuSys.Focus()

        ' Text is compared with the menu ID as a string. With menu 1 open (Text "1"), clicking
        ' mitProgram again hides the list and clears Text. Clicking mitExtras instead shows the
        ' refilled list with Text "2".
        If advL_MenuSys.Text = MenuID.ToString Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        Else
            advL_MenuSys.Visible = True
            advL_MenuSys.Text = MenuID
        End If

        ' The open sound plays only when this call left the popup visible, not when it toggled it
        ' closed.
        If advL_MenuSys.Visible = True Then SoundHint(SOUNDTYPE.MENUOPEN)
    End Sub

    ''' <summary>
    ''' Hiding also clears Text, so the next menu click opens the popup instead of counting as the
    ''' second click of a toggle.
    ''' </summary>
    Private Sub advL_MenuSys_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles advL_MenuSys.LostFocus
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' A tap on the main panel closes an open popup the same way.
    ''' </summary>
    Private Sub notOnMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseDown
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Clicks on the menu bar, the header or the record list close an open popup the same way.
    ''' </summary>
    Private Sub notOnMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMainMenu.Click, pnlMainHeader.Click, ladvMain.Click
        If Not advL_MenuSys Is Nothing And advL_MenuSys.Visible = True Then
            advL_MenuSys.Visible = False
            advL_MenuSys.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the open menu ID in Text and on the tapped row index, whose meaning follows
    ''' the reversed insert order in setMenuList. Each dialog gets a LOCK toolbar variant when
    ''' clsSafe.SAFE is set, is shown modally and disposed. Afterwards the popup is hidden and the
    ''' cursor reset.
    ''' </summary>
    Private Sub advL_MenuSys_CellClick(ByVal sender As System.Object, ByVal e As Resco.Controls.CellEventArgs) Handles advL_MenuSys.CellClick
        SoundHint(SOUNDTYPE.MENUCLOSE)

        Select Case advL_MenuSys.Text
            Case "0"
                Select Case e.RowIndex
                    ' Row 0, new file: without registration, creating a file is refused with a
                    ' notice once clsSafe.FileCount is above 0, and the dialog does not open.
                    Case 0
                        ' Neues File
                        If Not License.REGISTERED Then
                            ' Im not registered and trial ended
                            If clsSafe.FileCount > 0 Then
                                MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELPLOCK, False, 0)
                        Else
                            frmFile = New frm_File(TBARTYPE.CANCELOKHELP, False, 0)
                        End If
                        frmFile.ShowDialog()

                        frmFile.Dispose()

                    Case 1
                        ' Neuer Kartensatz
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELPLOCK, "")
                        Else
                            frmCards = New frm_Cards(TBARTYPE.CANCELOKHELP, "")
                        End If
                        frmCards.ShowDialog()

                        frmCards.Dispose()

                    ' Row 2 repeats cmdRecord_Click: a current category is required first. Without
                    ' registration the dialog opens only while clsSafe.ItemCount is at most 2, so
                    ' a count of 3 shows the notice.
                    Case 2
                        ' Neuer Datensatz
                        ' Only if category is selected
                        If iCategoryID < 1 Then
                            MessageBox.Show(intLT.getMessage("msgInf_NoCategory"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            ' With no category the chooser opens through PerformClick and the
                            ' method returns, so the record dialog does not follow even if a
                            ' category is then picked.
                            cmdCategory.PerformClick()
                            Exit Sub
                        End If

                        If Not License.REGISTERED Then
                            ' Im not registered and trial ended
                            If clsSafe.ItemCount > 2 Then
                                MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If

                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, iCategoryID, False, 0)
                        Else
                            frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, iCategoryID, False, 0)
                        End If
                        ' Only an OK result reloads the list, so cancelling keeps the rows as
                        ' shown, including any expanded record.
                        If frmItem.ShowDialog() = DialogResult.OK Then
                            LoadData(iCategoryID)
                        End If

                        frmItem.Dispose()

                    ' Row 3, new category; the record list is not reloaded after it.
                    Case 3
                        ' Neue KAtegorie
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELPLOCK, False, 0)
                        Else
                            frmCategory = New frm_Category(TBARTYPE.CANCELOKHELP, False, 0)
                        End If
                        frmCategory.ShowDialog()

                        frmCategory.Dispose()
                End Select
            Case "1"
                ' Menü Programm
                Select Case e.RowIndex
                    ' Row 0, password: when the dialog reports bStateChanged, this form's
                    ' DialogResult becomes Retry. If this form was shown modally, that ends it and
                    ' hands Retry to its caller.
                    Case 0
                        ' Kennwort ändern
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmPassword = New frm_Password(TBARTYPE.CANCELOKHELPLOCK)
                        Else
                            frmPassword = New frm_Password(TBARTYPE.CANCELOKHELP)
                        End If
                        frmPassword.ShowDialog()
                        If frmPassword.bStateChanged Then
                            DialogResult = System.Windows.Forms.DialogResult.Retry
                        End If

                        frmPassword.Dispose()

                    Case 1
                        ' Kartensätze
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Card, False)
                        Else
                            frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, False)
                        End If
                        frmChoice.ShowDialog()

                        frmChoice.Dispose()

                    Case 2
                        ' KArtensatz Im/Export
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmCardImEx = New frm_CardImEx(TBARTYPE.CANCELOKHELPLOCK)
                        Else
                            frmCardImEx = New frm_CardImEx(TBARTYPE.CANCELOKHELP)
                        End If
                        frmCardImEx.ShowDialog()

                        frmCardImEx.Dispose()


                    Case 3
                        ' Im/Export
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmImEx = New frm_ImEx(TBARTYPE.CANCELOKHELPLOCK)
                        Else
                            frmImEx = New frm_ImEx(TBARTYPE.CANCELOKHELP)
                        End If
                        frmImEx.ShowDialog()

                        frmImEx.Dispose()


                    ' Row 4 (mitProgramExit) ends this form with OK, which passes through
                    ' frm_Main_Closing; row 5 (mitProgramQuit) ends the whole application through
                    ' Application.Exit.
                    Case 4
                        ' Sperren
                        DialogResult = System.Windows.Forms.DialogResult.OK

                    Case 5
                        ' Beenden
                        Application.Exit()
                End Select
            Case "2"
                Select Case e.RowIndex
                    ' First-steps help shows the same thirteen message keys in both branches; only
                    ' the toolbar type differs. Toolbar button 0 is released afterwards.
                    Case 0
                        ' Hilfe Erste Schritte
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "mitExtrasFirstSteps", _
                                New String() {"Help_FirstSteps1", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", _
                                 "Help_FirstSteps5", "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", _
                                 "Help_FirstSteps9", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", _
                                 "Help_FirstSteps13"}, False, True)
                        Else
                            ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "mitExtrasFirstSteps", _
                                New String() {"Help_FirstSteps1", "Help_FirstSteps2", "Help_FirstSteps3", "Help_FirstSteps4", _
                                 "Help_FirstSteps5", "Help_FirstSteps6", "Help_FirstSteps7", "Help_FirstSteps8", _
                                 "Help_FirstSteps9", "Help_FirstSteps10", "Help_FirstSteps11", "Help_FirstSteps12", _
                                 "Help_FirstSteps13"}, False, True)
                        End If
                        tbarMain.Buttons(0).Pushed = False

                    Case 1
                        ' Passworterstellung
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            frmPWGen = New frm_PWGen(TBARTYPE.BACKHELPLOCK)
                        Else
                            frmPWGen = New frm_PWGen(TBARTYPE.BACKHELP)
                        End If
                        frmPWGen.ShowDialog()

                        frmPWGen.Dispose()

                    ' Row 2 opens the info dialog, with a BACK-only toolbar when registered and
                    ' the full toolbar otherwise; its result is not acted on.
                    Case 2
                        ' Über mCD Pro
                        Cursor.Current = Cursors.WaitCursor
                        If clsSafe.SAFE Then
                            If License.REGISTERED _
                                Then frmInfo = New frm_Info(TBARTYPE.BACK) _
                            Else frmInfo = New frm_Info(TBARTYPE.CANCELOKHELPLOCK)
                        Else
                            If License.REGISTERED _
                                Then frmInfo = New frm_Info(TBARTYPE.BACK) _
                            Else frmInfo = New frm_Info(TBARTYPE.CANCELOKHELP)
                        End If
                        If frmInfo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            ' Make nothing
                        End If

                        frmInfo.Dispose()
                End Select
        End Select
        ' The popup is hidden after any tap, including taps on rows that match no case.
        advL_MenuSys.Visible = False
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Toolbar am Top"

    ''' <summary>
    ''' Dispatches on the tapped button's ImageIndex compared with TBARITEM values; a button whose
    ''' index matches none of them does nothing.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        Select Case e.Button.ImageIndex

            Case TBARITEM.HELP ' Hilfe
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' The LOCK variant adds the Help_cmdLock page, giving 15 help pages instead of 14.
                If clsSafe.SAFE Then
                    ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELPLOCK, "lblHelpCaption", _
                        New String() {"Help_Main1", "Help_Main2", "Help_Main3", "Help_Main4", "Help_cmdEdit", "Help_cmdDel", _
                         "Help_Main5", "Help_Main6", "Help_Main7", "Help_Main8", "Help_Main9", "Help_Main10", _
                         "Help_cmdHelp", "Help_Main11", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Menu, frmLogIn.limgSmall, TBARTYPE.CANCELOKHELP, "lblHelpCaption", _
                        New String() {"Help_Main1", "Help_Main2", "Help_Main3", "Help_Main4", "Help_cmdEdit", "Help_cmdDel", _
                         "Help_Main5", "Help_Main6", "Help_Main7", "Help_Main8", "Help_Main9", "Help_Main10", _
                         "Help_cmdHelp", "Help_Main11"}, False, False)
                End If

                tbarMain.Buttons(0).Pushed = False


            ' Ends this form with OK, the same as the menu's mitProgramExit row.
            Case TBARITEM.EXIT ' Beenden
                DialogResult = System.Windows.Forms.DialogResult.OK


            Case TBARITEM.LOCK ' Sperren
                Lock()

        End Select

    End Sub

#End Region


    ''' <summary>
    ''' Cancels closing while clsSafe.LOCKED is set, with the disabled sound. Otherwise closing is
    ''' cancelled when clsSafe.SafeClose returns False. The clipboard is then emptied, so values
    ''' copied from value or password rows do not stay behind, and the lock sound plays.
    ''' </summary>
    Private Sub frm_Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            ' Close active category if exists
            If Not clsSafe.SafeClose Then
                e.Cancel = True
            End If

            'Clear the clipboard
            OpenNETCF.Windows.Forms.Clipboard.SetClipboardText("")

            SoundHint(SOUNDTYPE.LOCK)
        End If
    End Sub


#Region " Kategorie "

    ''' <summary>
    ''' Opens the category chooser, preset through strID with the current name. Yes means a category
    ''' was picked: name, header, icon and list all switch to it, and the list is filled from
    ''' frmChoice.iID. Any other result resets only when the chooser left strID empty, so backing
    ''' out keeps the current category.
    ''' </summary>
    Private Sub cmdCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCategory.Click
        Cursor.Current = Cursors.WaitCursor
        If clsSafe.SAFE Then
            frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.Category, True)
        Else
            frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Category, True)
        End If

        ' The chooser receives the current name before ShowDialog, and its strID after closing
        ' tells a picked, kept or cleared category apart.
        frmChoice.strID = strCategoryName
        Select Case frmChoice.ShowDialog
            Case DialogResult.Yes
                strCategoryName = frmChoice.strID

                If strCategoryName <> "" Then
                    lblMainHeader.Text = strSafeName & " / " & strCategoryName
                Else
                    lblMainHeader.Text = strSafeName
                End If
                If lblMainHeader.Text.Length > 30 Then lblMainHeader.Text = lblMainHeader.Text.Substring(0, 28) & "..."

                ' The chooser's icon is drawn over the menu color with FakeTransparency, like the
                ' default icon set in Load and ResetData.
                pbxCategory.Image = FakeTransparency(frmChoice.imgIcon, wkMenuColor)

                LoadData(frmChoice.iID)

            Case Else
                ' Clear Category
                If frmChoice.strID = "" Then
                    ResetData()
                End If

        End Select
        frmChoice.Dispose()
    End Sub

#End Region

#Region " Datensatz "

    ''' <summary>
    ''' Creates a new record in the current category; the category check comes before the license
    ''' check, so with no category the user is sent to the chooser without a license message.
    ''' </summary>
    Private Sub cmdRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRecord.Click

        ' Only if category is selected
        If iCategoryID < 1 Then
            MessageBox.Show(intLT.getMessage("msgInf_NoCategory"), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            cmdCategory.PerformClick()
            Return
        End If


        ' Without registration, a new record is allowed only while clsSafe.ItemCount is at most 2;
        ' at 3 the notice is shown and nothing opens.
        If Not License.REGISTERED Then
            ' Im not registered and trial ended
            If clsSafe.ItemCount > 2 Then
                MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return
            End If
        End If

        Cursor.Current = Cursors.WaitCursor
        If clsSafe.SAFE Then
            frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, iCategoryID, False, 0)
        Else
            frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, iCategoryID, False, 0)
        End If
        ' Reload only on OK; the new record then appears as a closed header like all others.
        If frmItem.ShowDialog() = DialogResult.OK Then
            LoadData(iCategoryID)
        End If

        frmItem.Dispose()
    End Sub

#End Region

#Region " Datei "

    ''' <summary>
    ''' Opens the file chooser; nothing on this form changes afterwards.
    ''' </summary>
    Private Sub cmdFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Cursor.Current = Cursors.WaitCursor
        If clsSafe.SAFE Then
            frmChoice = New frm_Choice(TBARTYPE.BACKADDHELPLOCK, frm_Choice.CHOICETYPE.File, True)
        Else
            frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.File, True)
        End If
        frmChoice.ShowDialog()

        frmChoice.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Returns to the no-category state. iCategoryID 0 makes the record commands ask for a category
    ''' first. The list is emptied, and caption, icon and header go back to their defaults, with the
    ''' header cut at 30 characters as in Load.
    ''' </summary>
    Private Sub ResetData()
        iCategoryID = 0
        ladvMain.DataRows.Clear()
        cmdCategory.Text = intLT.getMessage("cmdCategory")

        strCategoryName = ""
        pbxCategory.Image = FakeTransparency(New Bitmap(frmLogIn.limgSmall.Images(19)), wkMenuColor)

        lblMainHeader.Text = strSafeName
        If lblMainHeader.Text.Length > 30 Then lblMainHeader.Text = lblMainHeader.Text.Substring(0, 28) & "..."
    End Sub

    ''' <summary>
    ''' Stores ID as the current category, then rebuilds the list from clsSafe.ItemList(ID). Each
    ''' table row becomes one closed header row with the item ID in value 0 and its Field00 in value
    ''' 1. Clearing first also drops any expanded value and password rows, so every record is closed
    ''' after a reload. An empty table leaves the list empty.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        iCategoryID = ID
        Cursor.Current = Cursors.WaitCursor

        ladvMain.DataRows.Clear()

        Dim objData As DataTable = clsSafe.ItemList(ID)
        Dim rowAdd As Resco.Controls.Row
        For index As Integer = 0 To objData.Rows.Count - 1
            rowAdd = New Resco.Controls.Row(0, 0, 2)
            ' Value 0 holds the item ID, which OpenRecord, edit, delete and ShowDetails later read
            ' through e.DataRow(0).
            rowAdd.Item(0) = objData.Rows(index).Item("ID")
            rowAdd.Item(1) = objData.Rows(index).Item("Field00")
            ladvMain.DataRows.Add(rowAdd)
        Next

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Dispatches on the template name of the tapped row, then on the cell index. Header rows carry
    ''' the item ID in value 0: cells 0 and 1 expand or collapse, 2 edits, 3 deletes, 4 shows
    ''' details. Value and password rows carry the stored text in value 1.
    ''' </summary>
    Private Sub ladvMain_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles ladvMain.CellClick
        Cursor.Current = Cursors.WaitCursor

        Select Case e.DataRow.Template.Name
            Case "HeaderClosed"
                Select Case e.CellIndex
                    Case 0, 1
                        OpenRecord(e.DataRow(0), e.RowIndex)
                    Case 2
                        ' Edit record
                        If clsSafe.SAFE Then
                            frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, iCategoryID, True, e.DataRow(0))
                        Else
                            frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, iCategoryID, True, e.DataRow(0))
                        End If
                        If frmItem.ShowDialog() = DialogResult.OK Then
                            LoadData(iCategoryID)
                        End If

                        frmItem.Dispose()
                    ' Delete asks first with Cancel as the default button, and the list reloads
                    ' only when clsSafe.ItemDelete returns True.
                    Case 3
                        ' Datensatz löschen
                        If MessageBox.Show(intLT.getMessage("msgQ_DeleteRecord"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                            If clsSafe.ItemDelete(e.DataRow(0)) Then LoadData(iCategoryID)
                        End If

                    Case 4
                        ' Show Details
                        ShowDetails(e.DataRow(0))
                End Select
            ' Same commands on an expanded header, except that cells 0 and 1 collapse it.
            Case "HeaderOpen"
                Select Case e.CellIndex
                    Case 0, 1
                        CloseRecord(e.RowIndex)
                    Case 2
                        ' Edit record
                        If clsSafe.SAFE Then
                            frmItem = New frm_Item(TBARTYPE.CANCELOKHELPLOCK, iCategoryID, True, e.DataRow(0))
                        Else
                            frmItem = New frm_Item(TBARTYPE.CANCELOKHELP, iCategoryID, True, e.DataRow(0))
                        End If
                        ' The reload after an edit closes every record. To reopen the edited one,
                        ' each new row's value 0 is compared with the old ID, and that row is
                        ' expanded at its new index. When ItemList now returns no rows, no search
                        ' is made.
                        If frmItem.ShowDialog() = DialogResult.OK Then
                            LoadData(iCategoryID)

                            ' Reopen selected record
                            Dim iRow As Integer
                            If clsSafe.ItemList(iCategoryID).Rows.Count <> 0 Then
                                For iRow = 0 To ladvMain.DataRows.Count - 1
                                    If ladvMain.DataRows(iRow)(0) = e.DataRow(0) Then
                                        OpenRecord(e.DataRow(0), iRow)

                                        Exit For
                                    End If
                                Next
                            End If

                        End If

                        frmItem.Dispose()
                    Case 3
                        ' Datensatz löschen
                        If MessageBox.Show(intLT.getMessage("msgQ_DeleteRecord"), intLT.getMessage("msgCapt_Question"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                            If clsSafe.ItemDelete(e.DataRow(0)) Then LoadData(iCategoryID)
                        End If

                    Case 4
                        ' Show Details
                        ShowDetails(e.DataRow(0))
                End Select
            ' Copies the field value in value 1, not the caption, to the clipboard.
            Case "ValueRow"
                Select Case e.CellIndex
                    Case 2
                        ' Copy to clipboard
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                        SoundHint(SOUNDTYPE.MENUOPEN)
                End Select
            Case "PasswordRow"
                Select Case e.CellIndex
                    Case 2
                        ' Copy to clipboard
                        OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(e.DataRow(1).ToString)
                        SoundHint(SOUNDTYPE.MENUOPEN)
                        Exit Select
                    ' Tapping cell 1 switches the row's value 2 between a mask and the stored
                    ' password in value 1. If value 2 equals the password, it becomes one star per
                    ' character ("abc" becomes "***"); otherwise it is set to the password.
                    Case 1

                        ' View or hide password
                        If e.DataRow(2) = e.DataRow(1) Then
                            e.DataRow(2) = "".PadLeft(e.DataRow(1).ToString.Length, "*")
                        Else
                            e.DataRow(2) = e.DataRow(1).ToString
                        End If

                End Select

        End Select

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Expands the header at RowIndex by inserting, right below it, a row for each non-empty field
    ''' of type 2 (value row, template 2) or type 4 (password row, template 3). The header then
    ''' switches to template 1 and is selected. The field layout comes from the card named in the
    ''' item's Card column, or from the card named by the localized lblStandard text when Card is
    ''' empty.
    ''' </summary>
    Private Sub OpenRecord(ByVal ID As Integer, ByVal RowIndex As Integer)
        Dim objItem As System.Data.DataRow = clsSafe.ItemLoad(ID)
        Dim objCard As DataRow
        If Not objItem.Item("Card") = "" Then
            objCard = clsSettings.CardsGetCard(objItem.Item("Card"))
        Else
            objCard = clsSettings.CardsGetCard(intLT.getMessage("lblStandard"))
        End If

        ' iInsert starts at 1 and grows with each added row, so fields keep card order: with
        ' RowIndex 5 and three listed fields, the rows land at 6, 7 and 8.
        Dim iInsert As Integer = 1
        Dim iField As Integer
        Dim rowAdd As Resco.Controls.Row
        ' Column names use the field number padded to two digits: iField 3 reads Type03 and
        ' Field03 from the card and Field03 from the item. Fields of any other type get no row
        ' here.
        For iField = 0 To objCard("FieldCount") - 1
            If objCard("Type" & iField.ToString.PadLeft(2, "0")) = 2 Then
                ' Add ValueRow to ladvMain.DataRows
                If objItem("Field" & iField.ToString.PadLeft(2, "0")).ToString <> "" Then
                    rowAdd = New Resco.Controls.Row(2, 2, 2)
                    rowAdd.Item(0) = objCard("Field" & iField.ToString.PadLeft(2, "0")) & ":"
                    rowAdd.Item(1) = objItem("Field" & iField.ToString.PadLeft(2, "0")).ToString
                    ladvMain.DataRows.Insert(RowIndex + iInsert, rowAdd)
                    iInsert += 1
                End If
            End If

            If objCard("Type" & iField.ToString.PadLeft(2, "0")) = 4 Then
                ' Add PasswordRow to ladvMain.DataRows
                If objItem("Field" & iField.ToString.PadLeft(2, "0")).ToString <> "" Then
                    rowAdd = New Resco.Controls.Row(3, 3, 3)
                    rowAdd.Item(0) = objCard("Field" & iField.ToString.PadLeft(2, "0")) & ":"
                    rowAdd.Item(1) = objItem("Field" & iField.ToString.PadLeft(2, "0")).ToString
                    ' The password row keeps the stored text in value 1 and starts with a star
                    ' mask of the same length in value 2, which the PasswordRow click handler
                    ' toggles.
                    rowAdd.Item(2) = "".PadLeft(rowAdd.Item(1).ToString.Length, "*")
                    ladvMain.DataRows.Insert(RowIndex + iInsert, rowAdd)
                    iInsert += 1
                End If
            End If
        Next
        ' Switching the header to template 1 makes it read as "HeaderOpen" in ladvMain_CellClick,
        ' so the next tap on cells 0 or 1 collapses it.
        ladvMain.DataRows(RowIndex).SelectedTemplateIndex = 1
        ladvMain.DataRows(RowIndex).Selected = True
    End Sub

    ''' <summary>
    ''' Removes the value and password rows (templates 2 and 3) directly below RowIndex until it
    ''' meets another header or the end of the list. The header then returns to template 0 and is
    ''' deselected. The first check skips the loop when the header is the last row.
    ''' </summary>
    Private Sub CloseRecord(ByVal RowIndex As Integer)
        If RowIndex < ladvMain.DataRows.Count - 1 Then
            Do
                If ladvMain.DataRows(RowIndex + 1).CurrentTemplateIndex = 2 Or ladvMain.DataRows(RowIndex + 1).CurrentTemplateIndex = 3 Then
                    ladvMain.DataRows.RemoveAt(RowIndex + 1)
                Else
                    Exit Do
                End If

                ' After each removal, stops once the header has become the last row, so RowIndex +
                ' 1 is never read past the end.
                If RowIndex = ladvMain.DataRows.Count - 1 Then Exit Do
            Loop
        End If

        ladvMain.DataRows(RowIndex).SelectedTemplateIndex = 0
        ladvMain.DataRows(RowIndex).Selected = False
    End Sub

    ''' <summary>
    ''' Resolves the item and its card the same way as OpenRecord, then shows both in frm_Details as
    ''' a modal dialog and disposes it.
    ''' </summary>
    Private Sub ShowDetails(ByVal ID As Integer)
        ' Fill Hashtable with items
        Dim objItem As System.Data.DataRow = clsSafe.ItemLoad(ID)
        Dim objCard As DataRow
        If Not objItem.Item("Card") = "" Then
            objCard = clsSettings.CardsGetCard(objItem.Item("Card"))
        Else
            objCard = clsSettings.CardsGetCard(intLT.getMessage("lblStandard"))
        End If

        frmDetails = New frm_Details(objItem, objCard)
        frmDetails.ShowDialog()

        frmDetails.Dispose()
    End Sub
End Class
