' Drives the card screens and the colour selector through their forms, then checks the stored
' result through modMain.clsSettings, modMain.clsSafe and the export file. Each test starts the
' program in its own folder with TestEnv.StartProgram and ends it in Finally, so a failed assert
' still stops it. Dialogs are answered by actions passed to TestEnv.OnDialog, always registered
' before the call that opens the dialog and nested when one dialog opens another. Taps reach
' protected Control handlers by reflection. The xUnit collection "modMain" keeps these tests from
' running in parallel with others that share modMain's module state.
Imports System.IO
Imports System.Reflection
Imports myCodes

''' <summary>
''' Cards (record layouts) through their screens: add and edit with the icon picker (frm_Cards,
''' frm_Icons), copy and delete in the card list (frm_Choice card mode), card export and import
''' with the icon zip (frm_CardImEx), and the colours (colour selector from the login screen's
''' menu, GetColors).
''' </summary>
<Collection("modMain")>
Public Class CardTests

#Region "Helpers"

    ''' <summary>Opens a plain safe and loads the card icons, as the login and frm_Main do.</summary>
    Private Shared Sub OpenSafe(ByVal strDir As String)
        TestEnv.OpenNewSafe(strDir, "t4safe", "")
        ' Fills the login form's icon list, small image and icon table, so the icon link and
        ' picker in frm_Cards have icons to show; tests that open frm_Cards call OpenSafe first.
        Call New int_pW_Helper().LoadIcons(modMain.frmLogIn.limgIcons, modMain.frmLogIn.limgSmall.Images(23), modMain.frmLogIn.htIcons)
    End Sub

    ''' <summary>A tap at x on a row (rowHeight pixels high) of an AdvancedList.</summary>
    Private Shared Sub TapRow(ByVal ctlList As Control, ByVal iRow As Integer, ByVal iX As Integer, Optional ByVal iRowHeight As Integer = 24)
        ' The y lies in the middle of the row: row 2 at 24 pixels gives 2 * 24 + 24 \ 2 = 60; the
        ' x picks the cell within the row.
        Dim meaTap As New MouseEventArgs(MouseButtons.Left, 1, iX, iRow * iRowHeight + iRowHeight \ 2, 0)
        ' OnMouseUp is protected, so it is found on Control by reflection; Invoke still dispatches
        ' virtually, so the list's own override runs as it would for a real tap.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctlList, New Object() {meaTap})
    End Sub

    Private Shared Sub Tap(ByVal ctl As Control)
        ' Same reflection path as TapRow, raising Click without a mouse position.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The row of the card list that shows the card of that name (-1: none).</summary>
    Private Shared Function RowOf(ByVal frmList As frm_Choice, ByVal strName As String) As Integer
        For iRow As Integer = 0 To frmList.ladvChoice.DataRows.Count - 1
            ' Column 1 of a data row holds the card name; the first match wins.
            If CStr(frmList.ladvChoice.DataRows(iRow).Item(1)) = strName Then Return iRow
        Next
        Return -1
    End Function

    ''' <summary>The card list as frm_Main's menu opens it, handed to the action.</summary>
    Private Shared Sub OnCardList(ByVal actList As Action(Of frm_Choice))
        ' Card mode of the chooser, built as frm_Main's menu builds it.
        Dim frmList As New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Card, False)
        TestEnv.OnDialog(Sub(frm)
                             actList(frmList)
                             ' BACK closes the list so that ShowDialog below returns once the
                             ' action has run.
                             TestEnv.ClickToolBar(frmList, TBARITEM.BACK)
                         End Sub)
        frmList.ShowDialog()
        frmList.Dispose()
    End Sub

    Private Shared Function Combo(ByVal frmCards As frm_Cards, ByVal strName As String) As Resco.Controls.ItemComboBox
        ' Throws an InvalidCastException if the named item is not a combo box.
        Return DirectCast(frmCards.dtvCards.Items(strName), Resco.Controls.ItemComboBox)
    End Function

    ''' <summary>Answers the next message box with OK and keeps its text.</summary>
    Private Shared Sub CatchMessage(ByVal lstMessages As List(Of String))
        TestEnv.OnDialog(Sub(msg)
                             ' Each call covers one message box only, so a test calls it again
                             ' before every click that should raise another.
                             lstMessages.Add(TestEnv.DialogText(msg))
                             TestEnv.ClickButton(msg, "OK")
                         End Sub)
    End Sub

    ''' <summary>frm_CardImEx as the menus open it, with action 0 import or 1 export.</summary>
    Private Shared Sub RunCardImEx(ByVal iAction As Integer, ByVal strFile As String)
        Dim frmImEx As New frm_CardImEx(TBARTYPE.CANCELOKHELP)
        TestEnv.OnDialog(Sub(frm)
                             With frmImEx.dtvCardImEx
                                 ' Action index 0 imports and 1 exports; location index 0 is used
                                 ' in every run.
                                 DirectCast(.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = iAction
                                 DirectCast(.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
                                 If iAction = 0 Then
                                     ' An import chooses an existing file from the list, while an
                                     ' export types a new file name.
                                     DirectCast(.Items("dtvcbxFile"), Resco.Controls.ItemComboBox).SelectedItem = strFile
                                 Else
                                     .Items("dtvtxtFileName").Text = strFile
                                 End If
                             End With
                             TestEnv.ClickToolBar(frmImEx, TBARITEM.OK)
                         End Sub)
        ' A form that does not close with OK fails the test here.
        Assert.Equal(DialogResult.OK, frmImEx.ShowDialog())
        frmImEx.Dispose()
    End Sub

#End Region

#Region "Cards"

    <Fact>
    Public Sub AddCardWithFields_ThenEditItWithAnIconFromThePicker()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            OpenSafe(strDir)
            Dim strPicked As String = Nothing
            ' The list is opened once: ADD creates the card, then a tap on its row edits it in the
            ' same session.
            OnCardList(Sub(frmList)
                           TestEnv.OnDialog(Sub(frm)
                                                Dim frmCards As frm_Cards = DirectCast(frm, frm_Cards)
                                                frmCards.dtvCards.Items("dtvtxtName").Text = "Bank login"
                                                ' The asserts below expect four fields for index 2,
                                                ' as the rename test expects two for index 0.
                                                Combo(frmCards, "dtvcbxFields").SelectedIndex = 2
                                                frmCards.dtvCards.Items("dtvtxtFieldTitle00").Text = "User"
                                                frmCards.dtvCards.Items("dtvtxtFieldTitle01").Text = "PIN"
                                                ' The type is stored as the combo index: index 4
                                                ' here becomes Type01 = 4 in the assert.
                                                Combo(frmCards, "dtvcbxFieldType01").SelectedIndex = 4
                                                frmCards.dtvCards.Items("dtvtxtFieldTitle03").Text = "Web"
                                                Combo(frmCards, "dtvcbxFieldType03").SelectedIndex = 3
                                                ' No icon chosen: the question whether to go on without one.
                                                TestEnv.Answer("OK")
                                                TestEnv.ClickToolBar(frmCards, TBARITEM.OK)
                                            End Sub)
                           ' ADD opens frm_Cards, which the handler registered above fills in and
                           ' confirms.
                           TestEnv.ClickToolBar(frmList, TBARITEM.ADD)
                           Dim iRow As Integer = RowOf(frmList, "Bank login")
                           Assert.True(iRow >= 0)

                           TestEnv.OnDialog(Sub(frm)
                                                Dim frmCards As frm_Cards = DirectCast(frm, frm_Cards)
                                                Assert.Equal("PIN", frmCards.dtvCards.Items("dtvtxtFieldTitle01").Text)
                                                ' The picker's handler is queued before the icon
                                                ' link is tapped, because that tap opens frm_Icons.
                                                TestEnv.OnDialog(Sub(frmPick)
                                                                     Dim lbxIcons As OpenNETCF.Windows.Forms.ListBoxEx = DirectCast(frmPick, frm_Icons).lbxIcons
                                                                     For i As Integer = 0 To lbxIcons.Items.Count - 1
                                                                         If lbxIcons.Items(i).Text = "Key" Then lbxIcons.SelectedIndex = i
                                                                     Next
                                                                     ' Tapping the list after the selection takes the
                                                                     ' selected icon and closes the picker.
                                                                     Tap(lbxIcons)
                                                                 End Sub)
                                                ' The link item's private editor control is reached
                                                ' through TestEnv.Field and tapped like a user
                                                ' would.
                                                Tap(DirectCast(TestEnv.Field(frmCards.dtvCards.Items("dtvlnkIcon"), "ctlEditor"), Control))
                                                ' The link text is read before OK closes the form.
                                                strPicked = frmCards.dtvCards.Items("dtvlnkIcon").Text
                                                TestEnv.ClickToolBar(frmCards, TBARITEM.OK)
                                            End Sub)
                           ' x = 203 hits the cell that opens the edit form; these tests use 187
                           ' to copy and 219 to delete.
                           TapRow(frmList.ladvChoice, iRow, 203)
                       End Sub)

            Assert.Equal("Key", strPicked)
            Dim drCard As DataRow = modMain.clsSettings.CardsGetCard("Bank login")
            Assert.Equal("Key", CStr(drCard("Icon")))
            Assert.Equal(4, CInt(drCard("FieldCount")))
            ' Field02 was left without a title, so it is saved with the default title, the
            ' lblField text plus its 1-based number 3, and type 2.
            Assert.Equal(New Object() {"User", "PIN", modMain.intLT.getMessage("lblField") & " 3", "Web"}, New Object() {drCard("Field00"), drCard("Field01"), drCard("Field02"), drCard("Field03")})
            Assert.Equal(New Object() {0, 4, 2, 3}, New Object() {CInt(drCard("Type00")), CInt(drCard("Type01")), CInt(drCard("Type02")), CInt(drCard("Type03"))})
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub CardForm_RefusesEmptyFieldTitle_NoValueField_AndAnExistingName()
        Dim strDir As String = TestEnv.StartProgram()
        Dim lstMessages As New List(Of String)
        Try
            OpenSafe(strDir)
            Dim frmCards As New frm_Cards(TBARTYPE.CANCELOKHELP, "")
            TestEnv.OnDialog(Sub(frm)
                                 ' An icon is set first so the question about a missing icon does
                                 ' not come up.
                                 frmCards.dtvCards.Items("dtvlnkIcon").Text = "Key"
                                 ' An empty title on Field01 is reported with the 1-based number
                                 ' "2".
                                 frmCards.dtvCards.Items("dtvtxtFieldTitle01").Text = ""
                                 CatchMessage(lstMessages)
                                 TestEnv.ClickToolBar(frmCards, TBARITEM.OK)

                                 frmCards.dtvCards.Items("dtvtxtFieldTitle01").Text = "Notes"
                                 ' Type 1 on Field02 draws the message about value fields; setting
                                 ' it back to 2 below clears it.
                                 Combo(frmCards, "dtvcbxFieldType02").SelectedIndex = 1
                                 CatchMessage(lstMessages)
                                 TestEnv.ClickToolBar(frmCards, TBARITEM.OK)

                                 Combo(frmCards, "dtvcbxFieldType02").SelectedIndex = 2
                                 ' The name of the standard card is refused as one that exists.
                                 frmCards.dtvCards.Items("dtvtxtName").Text = modMain.intLT.getMessage("lblStandard")
                                 CatchMessage(lstMessages)
                                 TestEnv.ClickToolBar(frmCards, TBARITEM.OK)
                                 ' After the three refusals CANCEL closes the form, so nothing is
                                 ' saved, and only the standard card remains.
                                 TestEnv.ClickToolBar(frmCards, TBARITEM.CANCEL)
                             End Sub)
            frmCards.ShowDialog()
            frmCards.Dispose()

            Assert.Equal(New String() {String.Format(modMain.intLT.getMessage("msgInf_NoFieldTitle"), "2"), _
                                       modMain.intLT.getMessage("msgInf_NoValueFields"), _
                                       modMain.intLT.getMessage("msgInf_CardExists")}, lstMessages.ToArray)
            Assert.Equal(1, modMain.clsSettings.CardsGetList().Rows.Count)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub CardList_CopiesAndDeletesACard_TheStandardCardStays()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strStandard As String = modMain.intLT.getMessage("lblStandard")
        Dim strCopy As String = "Mail (" & modMain.intLT.getMessage("lblCopy") & ")"
        Try
            OpenSafe(strDir)
            ' The arguments are name, icon, field titles and their types, one type per title.
            Assert.True(modMain.clsSettings.CardsAddCard("Mail", "Mail", New String() {"Address", "Password"}, New Integer() {0, 4}))
            OnCardList(Sub(frmList)
                           ' x = 187 copies the card, adding "Mail (" + lblCopy + ")".
                           TapRow(frmList.ladvChoice, RowOf(frmList, "Mail"), 187)
                           Assert.True(RowOf(frmList, strCopy) >= 0)

                           ' The answer is queued for the delete question that the next tap
                           ' raises.
                           TestEnv.Answer("OK")
                           TapRow(frmList.ladvChoice, RowOf(frmList, "Mail"), 219)
                           Assert.Equal(-1, RowOf(frmList, "Mail"))

                           ' The standard card's row has no delete cell: a tap there asks nothing.
                           TapRow(frmList.ladvChoice, RowOf(frmList, strStandard), 185)
                           ' Neither tap on the standard card's row changes the list: it still has
                           ' two rows, the copy and the standard card.
                           TapRow(frmList.ladvChoice, RowOf(frmList, strStandard), 219)
                           Assert.Equal(2, frmList.ladvChoice.DataRows.Count)
                       End Sub)

            ' No queued answer is left over, so the taps on the standard card asked nothing.
            Assert.Equal(0, TestEnv.PendingDialogs)
            Dim drCopy As DataRow = modMain.clsSettings.CardsGetCard(strCopy)
            Assert.Equal(strCopy, CStr(drCopy("Name")))
            Assert.Equal("Mail", CStr(drCopy("Icon")))
            Assert.Equal("Password", CStr(drCopy("Field01")))
            Assert.Equal(4, CInt(drCopy("Type01")))
            Dim saNames As New List(Of String)
            For Each drCard As DataRow In modMain.clsSettings.CardsGetList().Rows
                saNames.Add(CStr(drCard("Name")))
            Next
            ' The list returns the copy before the standard card.
            Assert.Equal(New String() {strCopy, strStandard}, saNames.ToArray)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub EditCard_RenameFollowsInTheSafe_FewerFieldsLeaveNoOldOnesInTheExport()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            OpenSafe(strDir)
            Assert.True(modMain.clsSettings.CardsAddCard("Shop", "", New String() {"User", "Password", "Shop", "Note"}, New Integer() {0, 4, 3, 1}))
            ' The new category takes "Shop" as its default card; the rename must carry over to it.
            Assert.True(modMain.clsSafe.CategoryAdd("Online", "", "Shop"))
            Dim frmCards As New frm_Cards(TBARTYPE.CANCELOKHELP, "Shop")
            TestEnv.OnDialog(Sub(frm)
                                 frmCards.dtvCards.Items("dtvtxtName").Text = "Shops"
                                 ' Index 0 cuts the card from four fields to two.
                                 Combo(frmCards, "dtvcbxFields").SelectedIndex = 0
                                 TestEnv.ClickToolBar(frmCards, TBARITEM.OK)
                             End Sub)
            Assert.Equal(DialogResult.OK, frmCards.ShowDialog())
            frmCards.Dispose()

            Assert.Equal("Shops", CStr(modMain.clsSafe.CategoryListFull().Rows(0)("CardDefault")))
            Assert.True(modMain.clsSettings.CardExport(strDir & "\out.mcc"))
            Dim strXML As String = File.ReadAllText(strDir & "\out.mcc")
            ' The export writes each field as its type and title joined by "|".
            Assert.Contains("<Field01>4|Password</Field01>", strXML)
            ' The dropped fields 3 and 4 must not remain in the exported card.
            Assert.DoesNotContain("Field02", strXML)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

#Region "Card import and export"

    <Fact>
    Public Sub ExportedCardsAndIcons_ImportIntoAnotherProgramFolder()
        Dim strDirA As String = TestEnv.StartProgram()
        Dim strDirB As String = Nothing
        Try
            ' A real PNG in folder A's icons gives the export an icon to pack into the zip.
            Using bmpIcon As New Bitmap(16, 16), fsIcon As New FileStream(strDirA & "\icons\Piggy.png", FileMode.Create)
                bmpIcon.Save(fsIcon, Imaging.ImageFormat.Png)
            End Using
            Assert.True(modMain.clsSettings.CardsAddCard("Savings & more", "Piggy", New String() {"IBAN", "PIN", "Notes"}, New Integer() {2, 4, 1}))
            RunCardImEx(1, "t4cards")
            ' The export writes the card file and, next to it, the same name plus the zip
            ' extension for the icons.
            Assert.True(File.Exists(strDirA & "\t4cards." & modMain.strExtensionCardFile & modMain.strExtensionZIP))
            ' Both files are kept in memory across the stop of program A and written into folder B
            ' below.
            Dim baCards() As Byte = File.ReadAllBytes(strDirA & "\t4cards." & modMain.strExtensionCardFile)
            Dim baZip() As Byte = File.ReadAllBytes(strDirA & "\t4cards." & modMain.strExtensionCardFile & modMain.strExtensionZIP)
            TestEnv.StopProgram(strDirA)

            strDirB = TestEnv.StartProgram()
            ' Folder B starts without the icon, so its presence after the import shows that the
            ' zip was unpacked.
            Assert.False(File.Exists(strDirB & "\icons\Piggy.png"))
            File.WriteAllBytes(strDirB & "\t4cards." & modMain.strExtensionCardFile, baCards)
            File.WriteAllBytes(strDirB & "\t4cards." & modMain.strExtensionCardFile & modMain.strExtensionZIP, baZip)
            RunCardImEx(0, "t4cards")

            Dim drCard As DataRow = modMain.clsSettings.CardsGetCard("Savings & more")
            Assert.Equal("Savings & more", CStr(drCard("Name")))
            Assert.Equal("Piggy", CStr(drCard("Icon")))
            Assert.Equal(3, CInt(drCard("FieldCount")))
            Assert.Equal(New Object() {"IBAN", "PIN", "Notes"}, New Object() {drCard("Field00"), drCard("Field01"), drCard("Field02")})
            Assert.Equal(New Object() {2, 4, 1}, New Object() {CInt(drCard("Type00")), CInt(drCard("Type01")), CInt(drCard("Type02"))})
            ' The standard card plus the imported one.
            Assert.Equal(2, modMain.clsSettings.CardsGetList().Rows.Count)
            Assert.True(File.Exists(strDirB & "\icons\Piggy.png"))
        Finally
            ' Stops program B when it was started; program A was already stopped at that point.
            TestEnv.StopProgram(If(strDirB, strDirA))
        End Try
    End Sub

    <Fact>
    Public Sub CardImport_SkipsCardsThatExist_AndTakesTheOthers()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Assert.True(modMain.clsSettings.CardsAddCard("Web", "Web", New String() {"User", "Password"}, New Integer() {0, 4}))
            Assert.True(modMain.clsSettings.CardsAddCard("Phone", "Phone", New String() {"Number", "PIN"}, New Integer() {0, 4}))
            Assert.True(modMain.clsSettings.CardExport(strDir & "\both.mcc"))
            Assert.True(modMain.clsSettings.CardsDeleteCard("Phone"))
            ' Web now has "Login" as its first title, so the import below can show whether an
            ' existing card is overwritten.
            Assert.True(modMain.clsSettings.CardsEditCard("Web", 2, "Web", "Key", New String() {"Login", "Password"}, New Integer() {0, 4}))

            Assert.True(modMain.clsSettings.CardImport(strDir & "\both.mcc"))
            ' Phone is added again while Web keeps its edited title: standard, Web and Phone make
            ' three.
            Assert.Equal(3, modMain.clsSettings.CardsGetList().Rows.Count)
            Assert.Equal("Login", CStr(modMain.clsSettings.CardsGetCard("Web")("Field00")))
            Assert.Equal("PIN", CStr(modMain.clsSettings.CardsGetCard("Phone")("Field01")))

            ' A file that is no card file is refused and changes nothing.
            File.WriteAllText(strDir & "\bad.mcc", "no xml")
            ' False is returned and the count stays at three.
            Assert.False(modMain.clsSettings.CardImport(strDir & "\bad.mcc"))
            Assert.Equal(3, modMain.clsSettings.CardsGetList().Rows.Count)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub CardExport_WithOnlyTheStandardCard_IsRefused()
        Dim strDir As String = TestEnv.StartProgram()
        Dim lstMessages As New List(Of String)
        Try
            Dim frmImEx As New frm_CardImEx(TBARTYPE.CANCELOKHELP)
            TestEnv.OnDialog(Sub(frm)
                                 ' Export is chosen with no file name typed; with only the
                                 ' standard card there is nothing to export.
                                 DirectCast(frmImEx.dtvCardImEx.Items("dtvcbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 1
                                 DirectCast(frmImEx.dtvCardImEx.Items("dtvcbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
                                 CatchMessage(lstMessages)
                                 TestEnv.ClickToolBar(frmImEx, TBARITEM.OK)
                                 TestEnv.ClickToolBar(frmImEx, TBARITEM.CANCEL)
                             End Sub)
            frmImEx.ShowDialog()
            frmImEx.Dispose()
            Assert.Equal(New String() {modMain.intLT.getMessage("msgInf_NoCardToExport")}, lstMessages.ToArray)
            ' No card file was written into the program folder.
            Assert.Empty(Directory.GetFiles(strDir, "*." & modMain.strExtensionCardFile))
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

#Region "Colours"

    ''' <summary>Taps the base colour clrPick in the colour dialog and confirms it.</summary>
    Private Shared Sub PickColor(ByVal frmDialog As Form, ByVal clrPick As Color)
        For Each ctl As Control In TestEnv.FindControls(Of Control)(frmDialog)
            ' Candidate controls are matched by type name and by their InternalColor property,
            ' compared as ARGB values so named and plain colours match alike.
            If ctl.GetType.Name = "SmallColorControl" AndAlso DirectCast(ctl.GetType.GetProperty("InternalColor").GetValue(ctl, Nothing), Color).ToArgb = clrPick.ToArgb Then Tap(ctl)
        Next
        ' OK takes the tapped colour and closes the colour dialog.
        TestEnv.ClickButton(frmDialog, "OK")
    End Sub

    <Fact>
    Public Sub ColourSelector_OK_ColoursTheLoginScreen_AndTheNextStart()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            ' The RGB value to pick: 255, 255, 128.
            Dim clrBack As Color = Color.FromArgb(255, 255, 128)
            modMain.frmLogIn.Show()
            ' Pumps the message queue so the login form is shown before its menu is used.
            Application.DoEvents()
            TestEnv.OnDialog(Sub(frm)
                                 ' The inner handler answers the colour dialog that the button
                                 ' click below opens.
                                 TestEnv.OnDialog(Sub(dlg) PickColor(dlg, clrBack))
                                 ' That caption exists only while no background colour is set, as
                                 ' frm_pWColorSelector shows "(default)" for a colour it does not
                                 ' know.
                                 TestEnv.ClickButton(frm, "Background (default)")
                                 ' OK writes the colour file and closes the selector with
                                 ' DialogResult.OK.
                                 TestEnv.ClickButton(frm, "OK")
                             End Sub)
            modMain.frmLogIn.mitExtras.PerformClick()
            ' Row 1 of the system menu, 30 pixels high: y = 1 * 30 + 30 \ 2 = 45, which opens the
            ' colour selector.
            TapRow(modMain.frmLogIn.advL_MenuSys, 1, 60, 30)

            Assert.Equal(clrBack.ToArgb, modMain.wkBackColor.ToArgb)
            Assert.Equal(clrBack.ToArgb, modMain.frmLogIn.BackColor.ToArgb)

            ' Next start: the colours come from the file again.
            modMain.frmLogIn.Dispose()
            ' Resetting to white shows that the colour read back below comes from the file and not
            ' from what is left in memory.
            modMain.wkBackColor = Color.White
            modMain.GetColors()
            ' A fresh login form takes the colours that GetColors has just read.
            modMain.frmLogIn = New frm_LogIn
            modMain.frmLogIn.Show()
            Application.DoEvents()
            Assert.Equal(clrBack.ToArgb, modMain.frmLogIn.BackColor.ToArgb)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

End Class
