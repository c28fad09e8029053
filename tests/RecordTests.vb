' Drives the record screens of a fresh plain safe as a user would. Helpers simulate taps and keys
' by invoking the protected OnMouseUp, OnClick and OnKeyDown of the list and detail-view controls
' through reflection, computing each tap point from the row templates. Most tests open the main
' screen non-modally with ShowMain and queue handlers for the modal screens and messages in the
' order they will appear. They then press a button or tap a cell and compare what the handlers saw
' with what the safe's database holds. Tests that open a main screen dispose it in Finally before
' stopping the program environment.
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports myCodes

''' <summary>
''' Categories (frm_Category, frm_Choice category mode), records in the main list (frm_Main), the
''' details screen (frm_Details), new records (frm_Item) and the password generator (frm_PWGen).
''' </summary>
<Collection("modMain")>
Public Class RecordTests

#Region "Helpers"

    ''' <summary>
    ''' A plain safe with a card "Login" (text, number, password, web address) and a category "Web"
    ''' on it, made active as the main screen expects. Returns the category's ID.
    ''' </summary>
    Private Function NewSafeWithCategory(ByVal strDir As String) As Integer
        ' The card goes into the settings while the category lives in the safe, and the category
        ' names "Login" as its default card.
        TestEnv.OpenNewSafe(strDir, "t3Records", "")
        Assert.True(modMain.clsSettings.CardsAddCard("Login", "", New String() {"Title", "User", "Password", "Site"}, New Integer() {0, 2, 4, 3}))
        Assert.True(modMain.clsSafe.CategoryAdd("Web", "", "Login"))
        ' The new safe has only this category, so Rows(0) holds its ID.
        Dim iID As Integer = CInt(modMain.clsSafe.CategoryList.Rows(0)("ID"))
        Assert.True(modMain.clsSafe.CategorySetActive(iID))
        Return iID
    End Function

    ''' <summary>A user's tap on a cell of a list row (iRow -2: the footer).</summary>
    Private Sub TapCell(ByVal lst As Resco.Controls.AdvancedList, ByVal iRow As Integer, ByVal iCell As Integer)
        Dim tmplRow As Resco.Controls.RowTemplate
        Dim iTop As Integer = 0
        ' Footer case: e.g. a client height of 320 and a footer template of height 40 put the row
        ' top at 280.
        If iRow = -2 Then
            tmplRow = lst.Templates(lst.FooterRow.CurrentTemplateIndex)
            iTop = lst.ClientSize.Height - tmplRow.Height
        Else
            tmplRow = lst.Templates(lst.DataRows(iRow).CurrentTemplateIndex)
            ' A data row's top is the sum of the current template heights of the rows above it,
            ' e.g. heights 30 and 20 put row 2 at 50. Each row can use a different template, so
            ' heights are read per row.
            For i As Integer = 0 To iRow - 1
                iTop += lst.Templates(lst.DataRows(i).CurrentTemplateIndex).Height
            Next
        End If
        ' Bounds is relative to its row, so the tap's y adds the row top to the cell's vertical
        ' middle.
        Dim rctCell As Rectangle = tmplRow.CellTemplates(iCell).Bounds
        ' Example: a cell at X 40 with width 100 is tapped at x 90. A negative width has no
        ' middle, so the tap lands 2 pixels inside the left edge.
        Dim iX As Integer = rctCell.X + If(rctCell.Width < 0, 2, rctCell.Width \ 2)
        Dim meaTap As New MouseEventArgs(MouseButtons.Left, 1, iX, iTop + rctCell.Y + rctCell.Height \ 2, 0)
        ' OnMouseUp is protected on Control, so it is called through reflection with a left-button
        ' event at the computed point; the list reacts to the release as a tap.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lst, New Object() {meaTap})
    End Sub

    ''' <summary>A user's tap on a link item of a detail view.</summary>
    Private Sub TapItem(ByVal itm As Resco.Controls.Item)
        ' The item's private field ctlEditor holds the control shown for it, and raising that
        ' control's OnClick acts as the tap on the link.
        Dim ctlEditor As Control = CType(GetType(Resco.Controls.Item).GetField("ctlEditor", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(itm), Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctlEditor, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>A key pressed with Ctrl in the focused field of a detail view.</summary>
    Private Sub CtrlKey(ByVal dtv As Resco.Controls.DetailView, ByVal keyX As Keys)
        ' The Ctrl flag is combined into the key data, and the event is raised on the detail view
        ' rather than on a field. Callers set the focused field with SetFocus beforehand.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dtv, New Object() {New KeyEventArgs(keyX Or Keys.Control)})
    End Sub

    ''' <summary>The main screen of the open safe, as the login shows it.</summary>
    Private Function ShowMain() As frm_Main
        ' Show rather than ShowDialog keeps the test in control, and DoEvents lets the form load
        ' and fill its list before the caller reads it.
        Dim frmMain As New frm_Main(TBARTYPE.HELPEXITLOCK)
        ' The header is built from this name and the category, e.g. "t3Records / Bank".
        frmMain.strSafeName = "t3Records"
        frmMain.Show()
        Application.DoEvents()
        Return frmMain
    End Function

    Private Function ItemsOf(ByVal iCategory As Integer) As DataTable
        Return modMain.clsSafe.ItemList(iCategory)
    End Function

#End Region

#Region "Categories"

    <Fact>
    Public Sub Category_NewCategoryWithCardLink_IsSavedOnOK()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            NewSafeWithCategory(strDir)
            frmMain = ShowMain()
            Dim lstSeen As New List(Of String)
            ' Category button, Add in the chooser, the category screen.
            TestEnv.OnDialog(Sub(choice)
                                 ' Queued inside the chooser's handler before Add is pressed, so
                                 ' it receives the category screen that Add opens.
                                 TestEnv.OnDialog(Sub(frm)
                                                      Dim dtv As Resco.Controls.DetailView = CType(frm, frm_Category).dtvCategory
                                                      lstSeen.Add(CType(frm, frm_Category).lblCategoryCaption.Text)
                                                      ' Label and text are joined, so the expected value
                                                      ' is the name label followed by the default
                                                      ' new-category name.
                                                      lstSeen.Add(dtv.Items("dtvtxtName").Label & dtv.Items("dtvtxtName").Text)
                                                      dtv.Items("dtvtxtName").Text = "Bank"
                                                      dtv.Items("dtvtxtDescription").Text = "Accounts"
                                                      ' The card link opens the card chooser; a tap on the first card takes it.
                                                      TestEnv.OnDialog(Sub(cards) TapCell(CType(cards, frm_Choice).ladvChoice, 0, 1))
                                                      TapItem(dtv.Items("dtvlnkCard"))
                                                      ' The link now shows the card taken from the
                                                      ' chooser, expected to be "Login".
                                                      lstSeen.Add(dtv.Items("dtvlnkCard").Text)
                                                      ' After OK the category chooser comes back. Its row
                                                      ' count of 2 covers Web and the new Bank, and Back
                                                      ' closes it so the category button's click returns.
                                                      TestEnv.OnDialog(Sub(back)
                                                                           lstSeen.Add(CType(back, frm_Choice).ladvChoice.DataRows.Count.ToString)
                                                                           TestEnv.ClickToolBar(back, TBARITEM.BACK)
                                                                       End Sub)
                                                      TestEnv.ClickToolBar(frm, TBARITEM.OK)
                                                  End Sub)
                                 CType(choice, frm_Choice).cmdAdd.PerformClick()
                             End Sub)
            frmMain.cmdCategory.PerformClick()
            Assert.Equal(New String() {modMain.intLT.getMessage("lblCategoryCaption_Add"), _
                                       modMain.intLT.getMessage("dtvCategorytxtName") & modMain.intLT.getMessage("lblNewCategory"), _
                                       "Login", "2"}, lstSeen.ToArray)
            ' Rows(0) is expected to be the new Bank, ahead of Web.
            Dim drCategory As DataRow = modMain.clsSafe.CategoryList.Rows(0)
            Assert.Equal("Bank", drCategory("Name"))
            Assert.Equal("Accounts", drCategory("Description"))
            Assert.Equal("Login", drCategory("CardDefault"))
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub Category_EmptyNameIsRefused_NoCardTakesTheStandardCard()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t3Category", "")
            ' Opened directly, without a main screen. ShowDialog returns only once the second OK
            ' is accepted.
            Dim frmCategory As New frm_Category(TBARTYPE.CANCELOKHELP, False, 0)
            Dim lstMessages As New List(Of String)
            TestEnv.OnDialog(Sub(frm)
                                 frmCategory.dtvCategory.Items("dtvtxtName").Text = ""
                                 ' The empty name brings msgInf_NoCategoryName. After it the
                                 ' screen reappears, and the next queued handler receives it.
                                 TestEnv.OnDialog(Sub(msg)
                                                      lstMessages.Add(TestEnv.DialogText(msg))
                                                      TestEnv.ClickButton(msg, "OK")
                                                  End Sub)
                                 ' Still open: a name, no card, and OK again.
                                 TestEnv.OnDialog(Sub(again)
                                                      frmCategory.dtvCategory.Items("dtvtxtName").Text = "Shop"
                                                      ' With a name but no card, OK brings
                                                      ' msgInf_NoCardSelected. Answering OK saves the
                                                      ' category on the standard card, lblStandard.
                                                      TestEnv.OnDialog(Sub(q)
                                                                           lstMessages.Add(TestEnv.DialogText(q))
                                                                           TestEnv.ClickButton(q, "OK")
                                                                       End Sub)
                                                      TestEnv.ClickToolBar(again, TBARITEM.OK)
                                                  End Sub)
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            Assert.Equal(DialogResult.OK, frmCategory.ShowDialog())
            ' Both messages, in this order, show that each OK was checked on its own.
            Assert.Equal(New String() {modMain.intLT.getMessage("msgInf_NoCategoryName"), modMain.intLT.getMessage("msgInf_NoCardSelected")}, lstMessages.ToArray)
            Dim dtCategories As DataTable = modMain.clsSafe.CategoryList
            Assert.Equal(1, dtCategories.Rows.Count)
            Assert.Equal("Shop", dtCategories.Rows(0)("Name"))
            Assert.Equal(modMain.intLT.getMessage("lblStandard"), dtCategories.Rows(0)("CardDefault"))
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub CategoryChoice_ShowsRecordCounts_ChoosingLoadsItsRecords()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            Assert.True(modMain.clsSafe.CategoryAdd("Bank", "Accounts", "Login"))
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Mail", "me", "pw", ""}))
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Shop", "me", "pw", ""}))
            ' Relies on the second category getting the ID after Web's, e.g. Web 1 and Bank 2.
            Dim iBank As Integer = iWeb + 1
            Assert.True(modMain.clsSafe.ItemAdd(iBank, "Login", New String() {"Giro", "me", "pw", ""}))
            frmMain = ShowMain()
            ' The main screen starts on Web, the active category, with its two records as two
            ' closed rows.
            Assert.Equal(2, frmMain.ladvMain.DataRows.Count)

            Dim lstCounts As New List(Of String)
            TestEnv.OnDialog(Sub(choice)
                                 ' Sorted by name: Bank, then Web.
                                 Dim lst As Resco.Controls.AdvancedList = CType(choice, frm_Choice).ladvChoice
                                 ' Column 2 of a chooser row holds the description, a CRLF and the
                                 ' record count. Web has no description, so its text is only the
                                 ' count line.
                                 lstCounts.Add(CStr(lst.DataRows(0)(2)))
                                 lstCounts.Add(CStr(lst.DataRows(1)(2)))
                                 ' Cell 1 of row 0 picks Bank. The chooser closes and the main
                                 ' screen loads Bank with its single record.
                                 TapCell(lst, 0, 1)
                             End Sub)
            frmMain.cmdCategory.PerformClick()
            Assert.Equal(New String() {"Accounts" & vbCrLf & modMain.intLT.getMessage("lblRecords") & " 1", _
                                       modMain.intLT.getMessage("lblRecords") & " 2"}, lstCounts.ToArray)
            Assert.Equal(1, frmMain.ladvMain.DataRows.Count)
            Assert.Equal("Giro", frmMain.ladvMain.DataRows(0)(1))
            Assert.Equal("t3Records / Bank", frmMain.lblMainHeader.Text)
            Dim strActive As String = ""
            ' Only the returned ID is compared; the string argument is not checked.
            Assert.Equal(iBank, modMain.clsSafe.CategoryGetActive(strActive))
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub CategoryEdit_NewCardMovesTheRecordsOnYesOnly()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Mail", "me", "pw", ""}))
            Dim strStandard As String = modMain.intLT.getMessage("lblStandard")
            frmMain = ShowMain()

            ' Yes: Login -> Standard moves the record too; No: Standard -> Login leaves it.
            For Each strAnswer As String In New String() {"Yes", "No"}
                ' Both passes expect the record on Standard, because Yes moves it there and No
                ' then leaves it there. The category's own default card follows strNewCard each
                ' time.
                Dim strNewCard As String = If(strAnswer = "Yes", strStandard, "Login")
                Dim strOldCard As String = If(strAnswer = "Yes", "Login", strStandard)
                Dim lstSeen As New List(Of String)
                TestEnv.OnDialog(Sub(choice)
                                     TestEnv.OnDialog(Sub(frm)
                                                          Dim frmCategory As frm_Category = CType(frm, frm_Category)
                                                          lstSeen.Add(frmCategory.dtvCategory.Items("dtvtxtName").Text)
                                                          lstSeen.Add(frmCategory.dtvCategory.Items("dtvlnkCard").Text)
                                                          ' The card link's text is set directly instead of
                                                          ' going through the card chooser.
                                                          frmCategory.dtvCategory.Items("dtvlnkCard").Text = strNewCard
                                                          TestEnv.OnDialog(Sub(msg)
                                                                               lstSeen.Add(TestEnv.DialogText(msg))
                                                                               TestEnv.ClickButton(msg, strAnswer)
                                                                               ' After the answer the chooser returns, and Back
                                                                               ' closes it, which ends the click on the category
                                                                               ' button.
                                                                               TestEnv.OnDialog(Sub(back) TestEnv.ClickToolBar(back, TBARITEM.BACK))
                                                                           End Sub)
                                                          TestEnv.ClickToolBar(frm, TBARITEM.OK)
                                                      End Sub)
                                     ' Cell 2 of the only row opens Web for editing.
                                     TapCell(CType(choice, frm_Choice).ladvChoice, 0, 2)
                                 End Sub)
                frmMain.cmdCategory.PerformClick()
                Assert.Equal(New String() {"Web", strOldCard, modMain.intLT.getMessage("MsgQ_ChangeCards")}, lstSeen.ToArray)
                Assert.Equal(strNewCard, modMain.clsSafe.CategoryLoad(iWeb)("CardDefault"))
                Assert.Equal(strStandard, ItemsOf(iWeb).Rows(0)("Card"))
            Next
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub CategoryDelete_RemovesTheCategoryWithItsRecords()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Mail", "me", "pw", ""}))
            frmMain = ShowMain()
            Dim strQuestion As String = Nothing
            Dim iRowsLeft As Integer = -1
            TestEnv.OnDialog(Sub(choice)
                                 TestEnv.OnDialog(Sub(msg)
                                                      strQuestion = TestEnv.DialogText(msg)
                                                      TestEnv.ClickButton(msg, "OK")
                                                  End Sub)
                                 ' Queued after the message handler. The chooser comes back after
                                 ' the deletion, and its row count is taken before Back.
                                 TestEnv.OnDialog(Sub(back)
                                                      iRowsLeft = CType(back, frm_Choice).ladvChoice.DataRows.Count
                                                      TestEnv.ClickToolBar(back, TBARITEM.BACK)
                                                  End Sub)
                                 ' Cell 3 of a chooser row is the delete action.
                                 TapCell(CType(choice, frm_Choice).ladvChoice, 0, 3)
                             End Sub)
            frmMain.cmdCategory.PerformClick()
            Assert.Equal(modMain.intLT.getMessage("msgQ_DeleteCategory"), strQuestion)
            Assert.Equal(0, iRowsLeft)
            Assert.Equal(0, modMain.clsSafe.CategoryList.Rows.Count)
            ' An ItemCount of 0 shows that the record went with its category.
            Assert.Equal(0, modMain.clsSafe.ItemCount())
            ' The main screen drops the deleted category.
            Assert.Equal(0, frmMain.ladvMain.DataRows.Count)
            Assert.Equal("t3Records", frmMain.lblMainHeader.Text)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

#Region "Main list and details"

    <Fact>
    Public Sub MainList_TitleTapExpands_PasswordTapReveals_CopyAndCollapse()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Mail", "me", "s3cret", "http://mail.example"}))
            frmMain = ShowMain()
            Dim lst As Resco.Controls.AdvancedList = frmMain.ladvMain
            Assert.Equal(1, lst.DataRows.Count)

            ' Title tap: the number and the password field come below the title, the password masked.
            TapCell(lst, 0, 1)
            ' Expanded, the record takes three rows: the open header, the number row ("me") and
            ' the masked password row.
            Assert.Equal(3, lst.DataRows.Count)
            Assert.Equal("HeaderOpen", lst.DataRows(0).Template.Name)
            Assert.Equal("me", lst.DataRows(1)(1))
            Assert.Equal("PasswordRow", lst.DataRows(2).Template.Name)
            Assert.Equal("******", lst.DataRows(2)(2))

            ' Cell 1 of the password row toggles between the masked and the plain value, e.g.
            ' "******" to "s3cret" and back.
            TapCell(lst, 2, 1)
            Assert.Equal("s3cret", lst.DataRows(2)(2))
            TapCell(lst, 2, 1)
            Assert.Equal("******", lst.DataRows(2)(2))

            ' Cell 2 copies the plain password even though the row shows it masked at this point.
            TapCell(lst, 2, 2)
            Assert.Equal("s3cret", Clipboard.GetText())
            TapCell(lst, 1, 2)
            Assert.Equal("me", Clipboard.GetText())

            ' A second title tap collapses the three rows back to one closed header.
            TapCell(lst, 0, 1)
            Assert.Equal(1, lst.DataRows.Count)
            Assert.Equal("HeaderClosed", lst.DataRows(0).Template.Name)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub MainList_EditAndDeleteARecord()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Mail", "me", "pw", ""}))
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Shop", "you", "pw", ""}))
            frmMain = ShowMain()
            Dim lst As Resco.Controls.AdvancedList = frmMain.ladvMain

            ' Edit the open record: it is saved and shown open again.
            TapCell(lst, 0, 1)
            ' Queued before the tap on cell 2 of the open header, which opens the record's edit
            ' screen.
            TestEnv.OnDialog(Sub(frm)
                                 Dim frmItem As frm_Item = CType(frm, frm_Item)
                                 Assert.Equal("me", frmItem.dtvItem.Items("dtvtxtField01").Text)
                                 frmItem.dtvItem.Items("dtvtxtField01").Text = "admin"
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            TapCell(lst, 0, 2)
            ' Saved to Field01, and the list keeps the record open with "admin" in its number row.
            Assert.Equal("admin", ItemsOf(iWeb).Rows(0)("Field01"))
            Assert.Equal("HeaderOpen", lst.DataRows(0).Template.Name)
            Assert.Equal("admin", lst.DataRows(1)(1))

            ' Delete: Cancel keeps the record, OK deletes it.
            TestEnv.Answer("Cancel")
            ' Row 3 is Shop's header, below Mail's open header, number row and password row; cell
            ' 3 is the delete action.
            TapCell(lst, 3, 3)
            Assert.Equal(2, ItemsOf(iWeb).Rows.Count)
            Dim strQuestion As String = Nothing
            TestEnv.OnDialog(Sub(msg)
                                 strQuestion = TestEnv.DialogText(msg)
                                 TestEnv.ClickButton(msg, "OK")
                             End Sub)
            ' The same tap again, now answered with OK, deletes Shop.
            TapCell(lst, 3, 3)
            Assert.Equal(modMain.intLT.getMessage("msgQ_DeleteRecord"), strQuestion)
            Assert.Equal(1, ItemsOf(iWeb).Rows.Count)
            Assert.Equal("Mail", ItemsOf(iWeb).Rows(0)("Field00"))
            ' After the deletion the list holds one closed row, Mail.
            Assert.Equal(1, lst.DataRows.Count)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub Details_FullScreen_ShowsEveryField_RevealCopyAndBack()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"Mail", "me", "s3cret", "http://mail.example"}))
            frmMain = ShowMain()
            ' The returned function reports what the URL tap handed over for opening. It is called
            ' only after that tap.
            Dim fnOpened As Func(Of String) = TestEnv.FakeXdgOpen(strDir)
            Dim lstValues As New List(Of String)
            Dim boolFull As Boolean
            TestEnv.OnDialog(Sub(frm)
                                 Dim lst As Resco.Controls.AdvancedList = CType(frm, frm_Details).ladvDetails
                                 ' Full screen here means no border and a form size equal to the
                                 ' primary screen's.
                                 boolFull = frm.FormBorderStyle = FormBorderStyle.None AndAlso frm.Bounds.Size = Screen.PrimaryScreen.Bounds.Size
                                 For i As Integer = 0 To lst.DataRows.Count - 1
                                     ' Column 1 of each details row holds the plain value, so the
                                     ' password row lists "s3cret" here.
                                     lstValues.Add(lst.DataRows(i).Template.Name & "=" & CStr(lst.DataRows(i)(1)))
                                 Next
                                 ' As in the main list, cell 1 of the password row reveals the
                                 ' value in column 2 and cell 2 copies. Row 3, the web address,
                                 ' opens its URL on cell 2.
                                 TapCell(lst, 2, 1)
                                 lstValues.Add(CStr(lst.DataRows(2)(2)))
                                 TapCell(lst, 2, 2)
                                 lstValues.Add(Clipboard.GetText())
                                 TapCell(lst, 1, 2)
                                 lstValues.Add(Clipboard.GetText())
                                 ' The title's copy icon lies under its value cell's right end.
                                 TapCell(lst, 0, 2)
                                 lstValues.Add(Clipboard.GetText())
                                 TapCell(lst, 3, 2)
                                 lstValues.Add(fnOpened())
                                 ' Row -2 taps the footer's first cell, which closes the details
                                 ' screen so the tap below can return.
                                 TapCell(lst, -2, 0)
                             End Sub)
            ' Cell 4 of a main list row opens the details screen modally; all the steps above run
            ' inside this tap.
            TapCell(frmMain.ladvMain, 0, 4)
            Assert.True(boolFull)
            Assert.Equal(New String() {"StandardRow=Mail", "ValueRow=me", "PasswordRow=s3cret", "URLRow=http://mail.example", "s3cret", "s3cret", "me", "Mail", "http://mail.example"}, lstValues.ToArray)
            ' Expects no queued handler left over, i.e. every expected screen appeared.
            Assert.Equal(0, TestEnv.PendingDialogs)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub MainList_RecordWithoutCard_ExpandsAndShowsDetailsOnTheStandardCard()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            ' An empty card name with only two values: the record falls back to the standard card.
            Assert.True(modMain.clsSafe.ItemAdd(iWeb, "", New String() {"Mail", "me"}))
            frmMain = ShowMain()
            Dim lstValues As New List(Of String)
            TestEnv.OnDialog(Sub(frm)
                                 Dim lst As Resco.Controls.AdvancedList = CType(frm, frm_Details).ladvDetails
                                 For i As Integer = 0 To lst.DataRows.Count - 1
                                     lstValues.Add(lst.DataRows(i).Template.Name & "=" & CStr(lst.DataRows(i)(1)))
                                 Next
                                 TapCell(lst, -2, 0)
                             End Sub)
            TapCell(frmMain.ladvMain, 0, 4)
            ' Every field of the standard card (20), filled or not.
            Assert.Equal(20, lstValues.Count)
            ' Values beyond the two given appear empty, e.g. the third row "StandardRow=".
            Assert.Equal(New String() {"StandardRow=Mail", "StandardRow=me", "StandardRow="}, lstValues.GetRange(0, 3).ToArray)
            ' Expanding from the title also works for a record without a card.
            TapCell(frmMain.ladvMain, 0, 1)
            Assert.Equal("HeaderOpen", frmMain.ladvMain.DataRows(0).Template.Name)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

#Region "New record"

    <Fact>
    Public Sub NewRecord_FieldsByCardType_PasswordGeneratorAndKeys_SavedOnOK()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            frmMain = ShowMain()
            Dim lstSeen As New List(Of String)
            Dim strGenerated As String = Nothing
            TestEnv.OnDialog(Sub(frm)
                                 Dim dtv As Resco.Controls.DetailView = CType(frm, frm_Item).dtvItem
                                 ' Category and card links, then one field per card field.
                                 For i As Integer = 0 To dtv.Items.Count - 1
                                     lstSeen.Add(dtv.Items(i).Text)
                                 Next
                                 dtv.Items("dtvtxtField00").Text = "Bank"
                                 dtv.Items("dtvtxtField01").Text = "12345"
                                 ' Ctrl+A, Ctrl+X in the number field, Ctrl+V in the title field.
                                 dtv.Items("dtvtxtField01").SetFocus()
                                 ' Trace: Ctrl+A selects "12345", and Ctrl+X cuts it to the
                                 ' clipboard, emptying the number field.
                                 CtrlKey(dtv, Keys.A)
                                 CtrlKey(dtv, Keys.X)
                                 dtv.Items("dtvtxtField00").SetFocus()
                                 ' With SelectionLength 0 the paste inserts instead of replacing a
                                 ' selection, so "Bank" becomes "Bank12345".
                                 CType(dtv.Items("dtvtxtField00"), Resco.Controls.ItemTextBox).SelectionLength = 0
                                 CtrlKey(dtv, Keys.V)
                                 ' Ctrl+C of the whole title, Ctrl+V into the emptied number field.
                                 CtrlKey(dtv, Keys.A)
                                 ' The clipboard now holds "Bank12345", which the empty number
                                 ' field takes.
                                 CtrlKey(dtv, Keys.C)
                                 dtv.Items("dtvtxtField01").SetFocus()
                                 CtrlKey(dtv, Keys.V)
                                 ' Ctrl+V and the menu's Paste replace a selection: "http://" becomes "sftp://".
                                 Dim txtSite As Resco.Controls.ItemTextBox = CType(dtv.Items("dtvtxtField03"), Resco.Controls.ItemTextBox)
                                 txtSite.SetFocus()
                                 Clipboard.SetText("ftp")
                                 txtSite.SelectionStart = 0
                                 txtSite.SelectionLength = 4
                                 CtrlKey(dtv, Keys.V)
                                 Clipboard.SetText("sftp")
                                 txtSite.SelectionStart = 0
                                 txtSite.SelectionLength = 3
                                 CType(frm, frm_Item).mitPaste.PerformClick()
                                 ' The password generator of the context menu fills the password field.
                                 dtv.Items("dtvtxtField02").SetFocus()
                                 TestEnv.OnDialog(Sub(gen)
                                                      Dim frmPWGen As frm_PWGen = CType(gen, frm_PWGen)
                                                      ' Generate runs with the generator's defaults. The
                                                      ' kept strGeneratedPassword, 16 characters by the
                                                      ' later assert, is what the password field must
                                                      ' receive.
                                                      TapItem(frmPWGen.dtvPWGen.Items("dtvlnkGenerate"))
                                                      strGenerated = frmPWGen.strGeneratedPassword
                                                      TestEnv.ClickToolBar(gen, TBARITEM.BACK)
                                                  End Sub)
                                 ' The generator handler is queued before the menu click that
                                 ' opens frm_PWGen, and OK follows once the generator is closed.
                                 CType(frm, frm_Item).mitPWGen.PerformClick()
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            ' The record button opens frm_Item modally, so every step above runs inside this
            ' click.
            frmMain.cmdRecord.PerformClick()

            Assert.Equal(New String() {"Web", "Login", "", modMain.intLT.getMessage("lblNewItem"), "", "", "http://"}, lstSeen.ToArray)
            Assert.Equal(16, strGenerated.Length)
            Dim drItem As DataRow = ItemsOf(iWeb).Rows(0)
            Assert.Equal("Bank12345", drItem("Field00"))
            Assert.Equal("Bank12345", drItem("Field01"))
            Assert.Equal(strGenerated, drItem("Field02"))
            Assert.Equal("sftp://", drItem("Field03"))
            Assert.Equal("Login", drItem("Card"))
            ' The new record shows as one closed row in the main list.
            Assert.Equal(1, frmMain.ladvMain.DataRows.Count)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub NewRecord_EmptyTitleIsRefused()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            ' Opened directly on Web. ShowDialog ends with Cancel: the refused OK leaves the
            ' screen open, and the reappearing screen is cancelled.
            Dim frmItem As New frm_Item(TBARTYPE.CANCELOKHELP, iWeb, False, 0)
            Dim strMessage As String = Nothing
            TestEnv.OnDialog(Sub(frm)
                                 frmItem.dtvItem.Items("dtvtxtField00").Text = ""
                                 TestEnv.OnDialog(Sub(msg)
                                                      strMessage = TestEnv.DialogText(msg)
                                                      TestEnv.ClickButton(msg, "OK")
                                                  End Sub)
                                 TestEnv.OnDialog(Sub(again) TestEnv.ClickToolBar(again, TBARITEM.CANCEL))
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            Assert.Equal(DialogResult.Cancel, frmItem.ShowDialog())
            Assert.Equal("Please enter a value for Title.", strMessage)
            ' Nothing was saved for Web.
            Assert.Equal(0, ItemsOf(iWeb).Rows.Count)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub NewRecord_TrialLimitRefusesAFourthRecord()
        Dim strDir As String = TestEnv.StartProgram()
        Dim frmMain As frm_Main = Nothing
        Try
            Dim iWeb As Integer = NewSafeWithCategory(strDir)
            ' Unregistered: the steps below show that the third record is allowed and the fourth
            ' refused.
            Assert.False(modMain.License.REGISTERED)
            For i As Integer = 1 To 2
                ' Two records are added directly, and the third goes through the record screen.
                Assert.True(modMain.clsSafe.ItemAdd(iWeb, "Login", New String() {"R" & i, "", "", ""}))
            Next
            frmMain = ShowMain()

            ' The third record still opens the record screen.
            Dim boolOpened As Boolean = False
            TestEnv.OnDialog(Sub(frm)
                                 boolOpened = TypeOf frm Is frm_Item
                                 ' OK with the default title saves the third record.
                                 TestEnv.ClickToolBar(frm, TBARITEM.OK)
                             End Sub)
            frmMain.cmdRecord.PerformClick()
            Assert.True(boolOpened)
            Assert.Equal(3, ItemsOf(iWeb).Rows.Count)

            ' A fourth is refused with the registration notice.
            Dim strMessage As String = Nothing
            TestEnv.OnDialog(Sub(msg)
                                 strMessage = TestEnv.DialogText(msg)
                                 TestEnv.ClickButton(msg, "OK")
                             End Sub)
            ' The fourth attempt shows msgInf_NotRegistered instead of the record screen, and the
            ' count stays at 3.
            frmMain.cmdRecord.PerformClick()
            Assert.Equal(modMain.intLT.getMessage("msgInf_NotRegistered"), strMessage)
            Assert.Equal(3, ItemsOf(iWeb).Rows.Count)
        Finally
            If Not frmMain Is Nothing Then frmMain.Dispose()
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

#Region "Password generator"

    <Fact>
    Public Sub PasswordGenerator_EveryKindAndLength_CopiesTheResult()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t3PWGen", "")
            ' The pattern index matches the type index: 0 digits, 1 upper case, 2 lower case, 3
            ' letters, 4 upper case and digits, 5 lower case and digits, 6 letters and digits.
            Dim saPatterns() As String = {"^[0-9]+$", "^[A-Z]+$", "^[a-z]+$", "^[A-Za-z]+$", "^[A-Z0-9]+$", "^[a-z0-9]+$", "^[A-Za-z0-9]+$"}
            Dim frmPWGen As New frm_PWGen(TBARTYPE.BACKHELP)
            Dim lstFailed As New List(Of String)
            Dim strDefault As String = Nothing
            TestEnv.OnDialog(Sub(frm)
                                 Dim dtv As Resco.Controls.DetailView = frmPWGen.dtvPWGen
                                 ' Read before any change, so it is expected to be "16/6": length
                                 ' 16 and type 6.
                                 strDefault = dtv.Items("dtvcbxDigits").Text & "/" & CType(dtv.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex
                                 For iType As Integer = 0 To saPatterns.Length - 1
                                     ' 7 types times 3 lengths give 21 generated passwords.
                                     For Each iLength As Integer In New Integer() {3, 16, 32}
                                         CType(dtv.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = iType
                                         ' The length list starts at 3, so the index is the length
                                         ' minus 3, e.g. 16 at index 13 and 32 at index 29.
                                         CType(dtv.Items("dtvcbxDigits"), Resco.Controls.ItemComboBox).SelectedIndex = iLength - 3
                                         TapItem(dtv.Items("dtvlnkGenerate"))
                                         Dim strPassword As String = dtv.Items("dtvlnkPassword").Text
                                         ' Failures are collected as "type:length:password" and
                                         ' checked after the dialog, so one assert reports all of
                                         ' them.
                                         If strPassword.Length <> iLength OrElse Not Regex.IsMatch(strPassword, saPatterns(iType)) Then lstFailed.Add(iType & ":" & iLength & ":" & strPassword)
                                     Next
                                 Next
                                 ' Tapping the password link copies the last result to the
                                 ' clipboard: 32 letters and digits from the final loop step.
                                 TapItem(dtv.Items("dtvlnkPassword"))
                                 TestEnv.ClickToolBar(frm, TBARITEM.BACK)
                             End Sub)
            frmPWGen.ShowDialog()
            Assert.Equal("16/6", strDefault)
            Assert.Empty(lstFailed)
            Assert.Equal(frmPWGen.strGeneratedPassword, Clipboard.GetText())
            ' The password link stays visible after generating.
            Assert.True(frmPWGen.dtvPWGen.Items("dtvlnkPassword").Visible)
            frmPWGen.Dispose()
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#End Region

End Class
