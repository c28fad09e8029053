Option Strict On
Option Explicit On 
Imports Resco
Imports Resco.Controls

Partial Public Class frm_LogIn
   Inherits System.Windows.Forms.Form

   Friend limgIcons As New System.Windows.Forms.ImageList
   Friend strarrIcons() As String
   Friend htIcons As Hashtable
   ''' <summary>
   ''' Each dialog field holds only the form from its most recent opening. Every handler creates a
   ''' fresh instance, shows it modally and disposes it once ShowDialog returns, so no instance is
   ''' reused.
   ''' </summary>
   Private frmMaintenance As frm_Maintenance
   Private frmChoice As frm_Choice
   Private frmDB As frm_DB
   Private frmDBAdd As frm_DBAdd
   Private frmSettings As frm_Settings
   Private frmCardImEx As frm_CardImEx
   Private frmInfo As frm_Info
   Private frmMain As frm_Main
   ''' <summary>
   ''' Path, protection flag and number of the active database, written by the SafeGetActive call in
   ''' LoadActiveDB. cmdLogIn_Click reads them, and no other code assigns them.
   ''' </summary>
   Private strPathActiveDB As String
   ''' <summary>
   ''' True when the active database needs a password. It decides both whether the password item is
   ''' shown and which branch cmdLogIn_Click takes.
   ''' </summary>
   Private bSafeActiveDB As Boolean
   Private iSafeActiveDB As Integer

   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call
   End Sub

   ''' <summary>
   ''' The order matters: images, localized text, colours and toolbar are set up first. Then the
   ''' first-run assistant may run, and the active database is read last, so the fields show
   ''' settings as they stand after the assistant.
   ''' </summary>
   Private Sub frm_LogIn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

      ' Indexes into limgSmall, which the designer fills with 32 images (0 to 31). A changed index
      ' must stay in that range.
      Me.cmdSelectDB.Image = Me.limgSmall.Images.Item(24)
      Me.cmdAddDB.Image = Me.limgSmall.Images.Item(18)
      Me.cmdLogIn.Image = Me.limgSmall.Images.Item(4)

      ' The designer sets these buttons to MiddleCenter. Once an image is assigned they are
      ' switched to MiddleLeft.
      Me.cmdSelectDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
      Me.cmdAddDB.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
      Me.cmdLogIn.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft


      LoadText()
      LoadColors()
      LoadToolBar()

      ' The login panel is hidden while the assistant runs and shown again only if it returns
      ' True.
      If boolFirstRun Then
         Me.pnlLogIn.Visible = False
         Dim clsA As New cls_Assistent
         ' When the assistant returns False, loading stops here. The panel stays hidden, the wait
         ' cursor is not reset and LoadActiveDB is never called.
         If Not clsA.Assistent(Me.limgSmall) Then Exit Sub
         clsA = Nothing
         Me.pnlLogIn.Visible = True
      End If

      LoadActiveDB()

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

   End Sub

   ''' <summary>
   ''' The help button is handled in tbarMain_ButtonClick by its image index 0.
   ''' </summary>
   Private Sub LoadToolBar()

      FillToolBar(Me.tbarMain, TBARTYPE.HELP)

   End Sub

   ''' <summary>
   ''' Reads the shared colour values every time it is called. The colour selector calls it again
   ''' after GetColors, so it must only set properties and can run repeatedly.
   ''' </summary>
   Private Sub LoadColors()

      Me.BackColor = wkBackColor

      Me.pnlLogIn.BackColor = wkBackColor
      Me.pnlMenu.BackColor = wkMenuColor
      Me.pnlHeader.BackColor = wkMenuColor

      Me.cmdSelectDB.BackColor = wkButtonColor
      Me.cmdAddDB.BackColor = wkButtonColor
      Me.cmdLogIn.BackColor = wkButtonColor

      With Me.dtvLogIn
         .BackColor = wkBackColor
      End With
      ' Template 0 is the systemMenu row template that the designer adds to the popup list.
      With Me.advL_MenuSys
         .Templates(0).BackColor = wkMenuColor
         .GridColor = wkTableHeaderColor
      End With

   End Sub

   ''' <summary>
   ''' The designer stores each control's key as its text. Here those keys are swapped for localized
   ''' strings. DetailView items are looked up by the Name set in the designer, so renaming an item
   ''' breaks these lookups.
   ''' </summary>
   Private Sub LoadText()

      With intLT
         'load all text
         Me.mitDatabase.Text = .getMessage("mitDatabase")
         Me.mitProgram.Text = .getMessage("mitProgram")
         Me.mitExtras.Text = .getMessage("mitExtras")

         Me.lblLogInHeader.Text = .getMessage("lblLogInHeader")
         Me.cmdSelectDB.Text = .getMessage("cmdSelectDB")
         Me.cmdAddDB.Text = .getMessage("cmdAddDB")
         Me.cmdLogIn.Text = .getMessage("cmdLogIn")
         Me.dtvLogIn.Items.Item("dtvlblIntro").Label = .getMessage("dtvLogInlblIntro")
         Me.dtvLogIn.Items.Item("dtvtxtPassword").Label = .getMessage("dtvLogIntxtPassword")
         Me.dtvLogIn.Items.Item("dtvtxtDatabase").Label = .getMessage("dtvLogIntxtDatabase")

      End With

   End Sub

   ''' <summary>
   ''' Worked cases: with no active database the password is cleared and hidden. With a protected
   ''' database it is shown and focused. With an unprotected one it is hidden. The login button
   ''' starts disabled in the designer and is switched only in dtvLogIn_ItemChanged, which reacts to
   ''' the database item's text.
   ''' </summary>
   Public Sub LoadActiveDB()
      Dim strActiveDB As String = clsSettings.SafeGetActive(Me.strPathActiveDB, Me.bSafeActiveDB, Me.iSafeActiveDB)
      Me.dtvLogIn.Items.Item("dtvtxtDatabase").Text = strActiveDB
      ' Clearing happens only when the name is empty. Visibility is then decided by the flag below
      ' in every case.
      If Me.dtvLogIn.Items.Item("dtvtxtDatabase").Text = "" Then
         Me.dtvLogIn.Items.Item("dtvtxtPassword").Text = ""
         Me.dtvLogIn.Items.Item("dtvtxtPassword").Visible = False
      End If
      If Me.bSafeActiveDB Then
         Me.dtvLogIn.Items.Item("dtvtxtPassword").Visible = True
         Me.dtvLogIn.Items.Item("dtvtxtPassword").SetFocus()

      Else
         Me.dtvLogIn.Items.Item("dtvtxtPassword").Visible = False

      End If

   End Sub


   Private Sub frm_LogIn_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
      ' The test uses >=, so a square client area is treated as landscape too.
      If Me.Width >= Me.Height Then
         MessageBox.Show(intLT.getMessage("msgInf_LandscapeNotSupportedYet"), intLT.getMessage("msgCapt_Notice"), _
               MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

         devSM.ChangeMode(0)

      End If

   End Sub

   ''' <summary>
   ''' clsSafe is shared. Login paths that leave early through Exit Sub do not dispose it, so it is
   ''' released here if still set.
   ''' </summary>
   Private Sub frm_LogIn_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      If Not clsSafe Is Nothing Then
         clsSafe.Dispose()
      End If
   End Sub

   ''' <summary>
   ''' Menu IDs 0, 1 and 2 are the keys that setMenuList and advL_MenuSys_CellClick both switch on.
   ''' </summary>
   Private Sub mitDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitDatabase.Click
      setMenuList(0)
   End Sub
   Private Sub mitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitProgram.Click
      setMenuList(1)
   End Sub
   Private Sub mitExtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mitExtras.Click
      setMenuList(2)
   End Sub

   ''' <summary>
   ''' Rebuilds the popup list for the chosen menu and then toggles it. Column 0 of each row is an
   ''' image index into limgLarge (10 images, 0 to 9) through imgCell, and column 1 is the text.
   ''' </summary>
   Private Sub setMenuList(ByVal MenuID As Integer)
      Dim p As Point

      ' The input panel is switched off while the popup is in use. dtvLogIn_ItemGotFocus switches
      ' it back on.
      If Me.sipMain.Enabled Then Me.sipMain.Enabled = False

      Select Case MenuID
         Case 0 'sAb
            p = New Point(2, 177)
            ' Every Insert(0, r) puts the new row on top, so rows appear in reverse code order.
            ' Here the final indexes are 0 = select, 1 = open, 2 = new. advL_MenuSys_CellClick
            ' depends on this order.
            Me.advL_MenuSys.DataRows.Clear()
            Dim r As New Resco.Controls.Row(0, 0, 2)
            r(0) = 2
            r(1) = intLT.getMessage("mitDatabaseNew")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 8
            r(1) = intLT.getMessage("mitDatabaseOpen")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 9
            r(1) = intLT.getMessage("mitDatabaseSelect")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            Me.advL_MenuSys.Location = p
            ' Each row template is 30 pixels high: 3 rows × 30 + 1 = 91. The four-row menu below
            ' gives 4 × 30 + 1 = 121.
            Me.advL_MenuSys.Height = 91
            Me.advL_MenuSys.Width = 164

         Case 1 'sEx
            p = New Point(32, 147)
            ' Final order after the reversed inserts: 0 = settings, 1 = maintenance, 2 = card
            ' import/export, 3 = quit.
            Me.advL_MenuSys.DataRows.Clear()

            Dim r As New Resco.Controls.Row(0, 0, 2)
            r(0) = 4
            r(1) = intLT.getMessage("mitProgramQuit")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 1
            r(1) = intLT.getMessage("mitProgramCardImEx")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 0
            r(1) = intLT.getMessage("mitDatabaseMaintenance")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 3
            r(1) = intLT.getMessage("mitProgramSettings")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            Me.advL_MenuSys.Location = p
            Me.advL_MenuSys.Height = 121
            Me.advL_MenuSys.Width = 164

         Case 2 'sIn
            p = New Point(88, 177)
            ' Final order: 0 = first steps, 1 = colours, 2 = info or register. The last row's text
            ' depends on License.REGISTERED.
            Me.advL_MenuSys.DataRows.Clear()

            Dim r As New Resco.Controls.Row(0, 0, 2)
            r(0) = 7
            If License.REGISTERED Then
               r(1) = intLT.getMessage("mitExtrasInfo")
            Else
               r(1) = intLT.getMessage("mitExtrasRegister")
            End If
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 6
            r(1) = intLT.getMessage("mitExtrasColor")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            r = New Resco.Controls.Row(0, 0, 2)
            r(0) = 5
            r(1) = intLT.getMessage("mitExtrasFirstSteps")
            Me.advL_MenuSys.DataRows.Insert(0, r)

            Me.advL_MenuSys.Location = p
            Me.advL_MenuSys.Height = 91
            Me.advL_MenuSys.Width = 124

      End Select

      Me.advL_MenuSys.BringToFront()
      Me.advL_MenuSys.Focus()
      ' Text records which menu is open. Tapping the same menu again hides the list and clears
      ' Text, while another menu switches the list and its ID. The rows are rebuilt before this
      ' check, even when the list is about to close.
      If Me.advL_MenuSys.Text = MenuID.ToString Then
         Me.advL_MenuSys.Visible = False
         Me.advL_MenuSys.Text = ""
      Else
         Me.advL_MenuSys.Visible = True
         Me.advL_MenuSys.Text = MenuID.ToString()

      End If

      ' The sound plays only when the list ends up open, not when a tap closes it.
      If Me.advL_MenuSys.Visible Then SoundHint(SOUNDTYPE.MENUOPEN)

   End Sub

   Private Sub advL_MenuSys_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles advL_MenuSys.LostFocus
      ' Clearing Text along with hiding resets the toggle, so the next menu tap opens the list
      ' instead of closing it.
      If Not Me.advL_MenuSys Is Nothing And Me.advL_MenuSys.Visible = True Then
         Me.advL_MenuSys.Visible = False
         Me.advL_MenuSys.Text = ""

      End If
   End Sub
   ''' <summary>
   ''' A tap on the login panel outside the popup closes it in the same way as losing focus.
   ''' </summary>
   Private Sub notOnMenu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlLogIn.MouseDown
      If Not Me.advL_MenuSys Is Nothing And Me.advL_MenuSys.Visible = True Then
         Me.advL_MenuSys.Visible = False
         Me.advL_MenuSys.Text = ""

      End If
   End Sub
   ''' <summary>
   ''' Taps on the detail view, header or button panel also close the popup.
   ''' </summary>
   Private Sub notOnMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtvLogIn.Click, pnlHeader.Click, pnlMenu.Click
      If Not Me.advL_MenuSys Is Nothing And Me.advL_MenuSys.Visible = True Then
         Me.advL_MenuSys.Visible = False
         Me.advL_MenuSys.Text = ""

      End If
   End Sub
   ''' <summary>
   ''' Dispatches first on the menu ID kept in Text, then on RowIndex. The row numbers follow the
   ''' reversed insert order built in setMenuList.
   ''' </summary>
   Private Sub advL_MenuSys_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advL_MenuSys.CellClick
      SoundHint(SOUNDTYPE.MENUCLOSE)
      Select Case Me.advL_MenuSys.Text
         Case "0"
            Select Case e.RowIndex
               Case 0
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  Me.frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Database, True)
                  Me.frmChoice.ShowDialog()
                  ' The active database is reloaded whatever the dialog returns, before the dialog
                  ' is disposed.
                  LoadActiveDB()
                  Me.frmChoice.Dispose()
               Case 1 'sDadd
                  ' Without registration this dialog is refused entirely and none of the focus
                  ' handling below runs.
                  If Not License.REGISTERED Then
                     MessageBox.Show(intLT.getMessage("msgInf_NotRegistered2"), intLT.getMessage("msgCapt_NotRegistered"), _
                           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                     Exit Sub
                  End If

                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  Me.frmDBAdd = New frm_DBAdd(TBARTYPE.CANCELOKHELP)
                  If Me.frmDBAdd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                     boolFirstRunStep2 = False
                  End If
                  Me.frmDBAdd.Dispose()

               Case 2
                  If Not License.REGISTERED Then
                     ' Without registration, the dialog opens only when SafeGetList holds at most
                     ' one row. With 0 or 1 rows it proceeds; with 2 the message is shown and the
                     ' handler stops. The same limit applies in cmdAddDB_Click.
                     If Not clsSettings.SafeGetList.Rows.Count <= 1 Then
                        MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), _
                              MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Exit Sub
                     End If
                  End If

                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  Me.frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, 0)
                  If Me.frmDB.ShowDialog() = Windows.Forms.DialogResult.OK Then
                     LoadActiveDB()
                  End If
                  Me.frmDB.Dispose()

            End Select
         Case "1"
            Select Case e.RowIndex
               Case 0 'sSet
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  Me.frmSettings = New frm_Settings(TBARTYPE.CANCELOKHELP)
                  Me.frmSettings.ShowDialog()
                  ' The idle timer interval is re-read from settings after the dialog closes,
                  ' whether or not it was confirmed.
                  clsIdleTimer.INTERVAL = clsSettings.IDLESECS
                  Me.frmSettings.Dispose()

               Case 1 'sMaint
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  Me.frmMaintenance = New frm_Maintenance(TBARTYPE.CANCELOKHELP)
                  Me.frmMaintenance.ShowDialog()
                  Me.frmMaintenance.Dispose()

               Case 2 'sExIm
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  Me.frmCardImEx = New frm_CardImEx(TBARTYPE.CANCELOKHELP)
                  Me.frmCardImEx.ShowDialog()
                  Me.frmCardImEx.Dispose()

               Case 3 'sQuit
                  System.Windows.Forms.Application.Exit()

            End Select
         Case "2"
            Select Case e.RowIndex
               Case 0 'sInFS First Steps
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  ' New String(12) has upper bound 12, so the array holds 13 page keys. Adding a
                  ' page means raising the bound.
                  ShowHelp(Menu, limgSmall, _
                     TBARTYPE.NONE, "mitExtrasFirstSteps", _
                     New String(12) {"Help_FirstSteps1", _
                                 "Help_FirstSteps2", _
                                 "Help_FirstSteps3", _
                                 "Help_FirstSteps4", _
                                 "Help_FirstSteps5", _
                                 "Help_FirstSteps6", _
                                 "Help_FirstSteps7", _
                                 "Help_FirstSteps8", _
                                 "Help_FirstSteps9", _
                                 "Help_FirstSteps10", _
                                 "Help_FirstSteps11", _
                                 "Help_FirstSteps12", _
                                 "Help_FirstSteps13"}, False, True)
                  ' The toolbar help button is reset to not pushed after the help display returns.
                  Me.tbarMain.Buttons.Item(0).Pushed = False

               Case 1 'sInCS Color Selector
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  ' The selector receives the colour path and the current back colour. On OK the
                  ' shared colours are reloaded first and only then applied, since LoadColors
                  ' reads those shared values.
                  Dim fpWCS As New pocketWorks.int.ColorSelector.frm_pWColorSelector(strColorPath, wkBackColor)
                  If fpWCS.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                     GetColors()
                     LoadColors()

                  End If
                  fpWCS.Dispose()

               Case 2 'sInIN Info
                  System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                  If modMain.License.REGISTERED Then
                     frmInfo = New frm_Info(TBARTYPE.BACK)
                  Else
                     frmInfo = New frm_Info(TBARTYPE.CANCELOKHELP)
                  End If
                  Me.frmInfo.ShowDialog()
                  Me.frmInfo.Dispose()

            End Select
      End Select

      ' The password item gets focus back after every menu action except menu 1, row 2 (card
      ' import/export). This relies on Text still holding the menu ID at this point.
      If Me.dtvLogIn.Items.Item("dtvtxtPassword").Visible And Not (Me.advL_MenuSys.Text = "1" And e.RowIndex = 2) Then
         Me.dtvLogIn.Items.Item("dtvtxtPassword").SetFocus()
      End If

      Me.advL_MenuSys.Visible = False

   End Sub

   Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
      ' Only the button with image index 0 (help) is handled. ShowHelp gets New String(6), which
      ' holds 7 page keys.
      Select Case e.Button.ImageIndex
         Case TBARITEM.HELP

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            SoundHint(SOUNDTYPE.MENUOPEN)

            ShowHelp(Menu, limgSmall, TBARTYPE.NONE, "lblHelpCaption", _
               New String(6) {"Help_LogIn1", _
                           "Help_LogIn2", _
                           "Help_LogIn3", _
                           "Help_LogIn4", _
                           "Help_LogIn5", _
                           "Help_LogIn6", _
                           "Help_cmdHelp"}, False, False)

            Me.tbarMain.Buttons.Item(0).Pushed = False

      End Select

   End Sub

   ''' <summary>
   ''' Does the same as row 0 of the database menu: choose a database, then always reload the active
   ''' one.
   ''' </summary>
   Private Sub cmdSelectDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelectDB.Click

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
      Me.frmChoice = New frm_Choice(TBARTYPE.BACKADDHELP, frm_Choice.CHOICETYPE.Database, True)
      Me.frmChoice.ShowDialog()
      LoadActiveDB()
      Me.frmChoice.Dispose()


   End Sub

   ''' <summary>
   ''' The input panel is on only while a DetailView item has focus; ItemLostFocus turns it off
   ''' again.
   ''' </summary>
   Private Sub dtvLogIn_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLogIn.ItemGotFocus
      If Not Me.sipMain.Enabled Then Me.sipMain.Enabled = True

   End Sub

   Private Sub dtvLogIn_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLogIn.ItemLostFocus
      If Me.sipMain.Enabled Then Me.sipMain.Enabled = False

   End Sub

   ''' <summary>
   ''' Opens the same dialog, with the same registration limit, as row 2 of the database menu. On
   ''' cancel the password item gets focus back if it is visible.
   ''' </summary>
   Private Sub cmdAddDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddDB.Click

      If Not License.REGISTERED Then
         If Not clsSettings.SafeGetList.Rows.Count <= 1 Then
            MessageBox.Show(intLT.getMessage("msgInf_NotRegistered"), intLT.getMessage("msgCapt_NotRegistered"), _
                  MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
         End If
      End If

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
      Me.frmDB = New frm_DB(TBARTYPE.CANCELOKHELP, 0)
      If Me.frmDB.ShowDialog() = Windows.Forms.DialogResult.OK Then
         LoadActiveDB()
      Else
         If Me.dtvLogIn.Items.Item("dtvtxtPassword").Visible Then
            Me.dtvLogIn.Items.Item("dtvtxtPassword").SetFocus()
         End If
      End If
      Me.frmDB.Dispose()

   End Sub

   ''' <summary>
   ''' Only the database item matters. An empty name disables both the password entry and the login
   ''' button, and any other text enables them.
   ''' </summary>
   Private Sub dtvLogIn_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLogIn.ItemChanged
      Select Case e.Name
         Case "dtvtxtDatabase"
            If Me.dtvLogIn.Items.Item("dtvtxtDatabase").Text = "" Then
               Me.dtvLogIn.Items.Item("dtvtxtPassword").Enabled = False
               Me.cmdLogIn.Enabled = False
            Else
               Me.dtvLogIn.Items.Item("dtvtxtPassword").Enabled = True
               Me.cmdLogIn.Enabled = True
            End If

         Case Else

      End Select

   End Sub

   ''' <summary>
   ''' Opens the active database into the shared clsSafe using the path and number that LoadActiveDB
   ''' stored. Unprotected databases open with no argument; protected ones need the typed password.
   ''' Either way frm_Main is shown modally, and a Retry result reloads the active database.
   ''' </summary>
   Private Sub cmdLogIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLogIn.Click
      Dim boolTrySilent As Boolean = True

      If Not clsSafe Is Nothing Then clsSafe.Dispose()
      clsSafe = New cls_SafeDB(Me.strPathActiveDB, Me.iSafeActiveDB)

      Select Case Me.bSafeActiveDB
         Case False
            If Not clsSafe.SafeOpen Then
               MessageBox.Show(intLT.getMessage("msgErr_TryAgain"), intLT.getMessage("msgCapt_Error"), _
                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
               ' Exits without disposing clsSafe; the next login click or frm_LogIn_Closing
               ' disposes it if it is still set.
               Exit Sub
            Else
               System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
               Me.frmMain = New frm_Main(TBARTYPE.HELPEXITLOCK)
               Me.frmMain.strSafeName = Me.dtvLogIn.Items.Item("dtvtxtDatabase").Text

               If Me.frmMain.ShowDialog() = Windows.Forms.DialogResult.Retry Then
                  LoadActiveDB()
               End If
            End If
            ' Reached only after a successful open, because the failure branch exits above.
            Me.frmMain.Dispose()

         Case True
            ' An empty password is rejected before any open attempt, so it never reaches SafeOpen
            ' or LockCount.
            If Me.dtvLogIn.Items.Item("dtvtxtPassword").Text = "" Then
               MessageBox.Show(intLT.getMessage("msginf_PasswordNotSupplied"), intLT.getMessage("msgCapt_Notice"), _
                     MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
               Me.dtvLogIn.Items.Item("dtvtxtPassword").SetFocus()
               Exit Sub
            ElseIf clsSafe.SafeOpen(Me.dtvLogIn.Items.Item("dtvtxtPassword").Text) Then
               ' The typed password is cleared right after a successful open, so it is not left in
               ' the box when frm_Main returns.
               Me.dtvLogIn.Items.Item("dtvtxtPassword").Text = ""
               System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
               ' LockCount(True) is called on success and LockCount(False) on a wrong password.
               LockCount(True)
               Me.frmMain = New frm_Main(TBARTYPE.HELPEXITLOCK)
               Me.frmMain.strSafeName = Me.dtvLogIn.Items.Item("dtvtxtDatabase").Text
               ' The idle timer is reset just before the main form is shown.
               clsIdleTimer.Reset()
               If Me.frmMain.ShowDialog() = Windows.Forms.DialogResult.Retry Then
                  LoadActiveDB()
               End If
               Me.frmMain.Dispose()
            Else
               ' Only when LockCount(False) returns False are the message shown and the box
               ' cleared. When it returns True, control falls through to the disposal below.
               If Not LockCount(False) Then
                  MessageBox.Show(intLT.getMessage("msgErr_WrongPassword"), intLT.getMessage("msgCapt_Error"), _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                  Me.dtvLogIn.Items.Item("dtvtxtPassword").Text = ""
                  Me.dtvLogIn.Items.Item("dtvtxtPassword").SetFocus()

                  Exit Sub
               End If
            End If

      End Select

      ' Reached after a finished main-form session, or when LockCount(False) returned True. Paths
      ' that exit earlier leave clsSafe for the next login click or frm_LogIn_Closing.
      clsSafe.Dispose()
      clsSafe = Nothing

   End Sub


End Class
