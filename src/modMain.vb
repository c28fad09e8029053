Imports System.IO
Imports System.Text

''' <summary>
''' The program's start and its shared state: paths, the open safe and the settings, the texts,
''' the colours, the toolbar layouts, the lock of an encrypted safe and the count of wrong
''' passwords.
''' </summary>
Public Module modMain

#Region "Enums"

    ''' <summary>
    ''' Toolbar layouts handed to FillToolBar, to the forms and to ShowHelp. frm_Info passes the
    ''' numbers 8 and 9 for the cancel/OK/help layouts with and without lock.
    ''' </summary>
    Public Enum TBARTYPE
        NONE = 0
        HELP = 1
        BACK = 2
        BACKHELP = 3
        BACKHELPLOCK = 4
        BACKADDHELP = 5
        BACKADDHELPLOCK = 6
        HELPEXITLOCK = 7
        CANCELOKHELPLOCK = 8
        CANCELOKHELP = 9
    End Enum

    ''' <summary>
    ''' The toolbar buttons; each value is the button's ImageIndex, which the forms' ButtonClick
    ''' handlers test.
    ''' </summary>
    Public Enum TBARITEM
        HELP = 0
        [EXIT] = 1
        LOCK = 2
        BACK = 3
        ADD = 4
        CANCEL = 5
        OK = 6
    End Enum

    Public Enum SOUNDTYPE
        MENUOPEN
        MENUCLOSE
        DISABLED
        RECBEGIN
        RECEND
        LOCK
        UNLOCK
    End Enum

#End Region

#Region "Vars"

    ' Paths, set by Main
    Public strAppPath As String
    Public strConfigPath As String
    Public strColorPath As String

    Public Const strLanguageDefault As String = "en"
    ''' <summary>
    ''' Folder of the safes under a storage location, e.g. "\My Documents" & strFolderData.
    ''' </summary>
    Public Const strFolderData As String = "\myCodes"
    Public Const strFileFilter As String = "All files (*.*)|*.*"
    ''' <summary>
    ''' File extensions without the dot (callers add "." themselves); neither may contain the other,
    ''' because frm_DBAdd tells them apart with InStr.
    ''' </summary>
    Public Const strExtensionDatabaseSafe As String = "mcs"
    Public Const strExtensionDatabaseUnSafe As String = "mcu"
    Public Const strExtensionCardFile As String = "mcc"
    ''' <summary>
    ''' Appended to a file name as it is, so it carries its dot.
    ''' </summary>
    Public Const strExtensionZIP As String = ".zip"

    ''' <summary>
    ''' Import sources in the order of cls_SafeDB.IMPORTTYPE: name, file extension and whether a
    ''' password is needed (1) or not (0).
    ''' </summary>
    Public saImportTypes() As String = New String() {"myCodes lite (XML)"}
    Public saImportExt() As String = New String() {"xml"}
    Public iaImportNP() As Integer = New Integer() {1}
    ''' <summary>
    ''' Export targets in the order of cls_SafeDB.EXPORTTYPE.
    ''' </summary>
    Public saExportType() As String = New String() {"XML", "Text"}
    Public saExportExt() As String = New String() {"xml", "txt"}

    ' Shared objects
    Public clsSafe As cls_SafeDB
    Public clsSettings As cls_SettingsDB
    Public intLT As int_pW_LanguageText
    Public frmLogIn As frm_LogIn
    Public clsIdleTimer As cls_IdleTimer
    Public License As New pocketWorks.dev.License
    Public devSM As New pocketWorks.dev.ScreenMode

    ''' <summary>
    ''' Set when Main had to create the settings database: the assistant runs before the login
    ''' (boolFirstRun) and again at the first login (boolFirstRunStep2).
    ''' </summary>
    Public boolFirstRun As Boolean = False
    Public boolFirstRunStep2 As Boolean = False

    ' Colours (GetColors)
    Private ReadOnly clrDefaultBack As Color = Color.White
    Private ReadOnly clrDefaultMenu As Color = Color.FromArgb(&HC8, &HDC, &HF0)
    Private ReadOnly clrDefaultButton As Color = Color.FromArgb(&HE6, &HE6, &HE6)
    Private ReadOnly clrDefaultTable As Color = Color.White
    Private ReadOnly clrDefaultTableHeader As Color = Color.FromArgb(&HDC, &HE6, &HF0)
    Private ReadOnly clrDefaultSelected As Color = Color.FromArgb(&HFF, &HF5, &HC8)

    Public wkBackColor As Color = clrDefaultBack
    Public wkMenuColor As Color = clrDefaultMenu
    Public wkButtonColor As Color = clrDefaultButton
    Public wkTableColor As Color = clrDefaultTable
    Public wkTableHeaderColor As Color = clrDefaultTableHeader
    Public wkSelectedColor As Color = clrDefaultSelected

    ' Lock and lock-out
    Private boolLocking As Boolean = False
    Private iLockCount As Integer = 0
    ''' <summary>
    ''' The third wrong password in a row locks the program out for LOCKMINUTES minutes.
    ''' </summary>
    Private Const LOCKCOUNTMAX As Integer = 3
    Private Const LOCKMINUTES As Integer = 5

    ' Toolbar button texts by image index (the toolbar images are blank placeholders)
    Private ReadOnly saToolBarText() As String = New String() {"Help", "Exit", "Lock", "Back", "Add", "Cancel", "OK"}

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by Lock: every open screen hides its panel (or closes) until UnLocked.
    ''' </summary>
    Public Event Locked()
    Public Event UnLocked()

#End Region

#Region "Main"

    <STAThread()> _
    Public Sub Main()
        ' Paths
        strAppPath = Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath)
        strConfigPath = strAppPath & "\Settings.sdf"
        strColorPath = strAppPath & "\Colors.txt"

        ' Texts (cls_FirstRun already needs them)
        intLT = New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.TEXT, strLanguageDefault)

        ' First start: create the settings database
        If Not File.Exists(strConfigPath) Then
            Dim clsFR As New cls_FirstRun(strConfigPath)
            boolFirstRun = clsFR.FirstRun()
            boolFirstRunStep2 = boolFirstRun
            clsFR = Nothing
        End If

        ' Settings
        clsSettings = New cls_SettingsDB(strConfigPath)
        clsSettings.LoadSettings()

        ' Locked out after too many wrong passwords?
        If clsSettings.UNLOCKTIME > DateTime.Now Then
            MessageBox.Show(String.Format(intLT.getMessage("msgInf_ProgramLocked"), clsSettings.UNLOCKTIME.ToString("t")), intLT.getMessage("msgCapt_Notice"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            clsSettings.Dispose()
            Exit Sub
        End If

        GetColors()

        ' Idle timer: no input for the idle time, or a standby, locks an open encrypted safe
        clsIdleTimer = New cls_IdleTimer(clsSettings.IDLESECS)
        AddHandler cls_IdleTimer.AppTimeout, AddressOf Lock
        AddHandler cls_IdleTimer.StandBy, AddressOf Lock
        OpenNETCF.Windows.Forms.ApplicationEx.AddMessageFilter(clsIdleTimer)

        frmLogIn = New frm_LogIn
        AddHandler frmLogIn.FormClosing, AddressOf QuitClosing
        Application.Run(frmLogIn)
    End Sub

    ''' <summary>
    ''' Under Mono a quit (Application.Exit) from a modal screen, such as frm_Main's menu, hides the
    ''' windows but leaves the login screen's message loop running: the program then ends as soon
    ''' as no window shows any more.
    ''' </summary>
    Private Sub QuitClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.ApplicationExitCall Then AddHandler Application.Idle, AddressOf QuitWhenHidden
    End Sub

    Private Sub QuitWhenHidden(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms
            If frm.Visible Then Exit Sub
        Next
        Environment.Exit(0)
    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' Fills the toolbar with the buttons of the layout, left to right. Each button's ImageIndex is
    ''' its TBARITEM; the help button is a toggle button (pushed while help shows).
    ''' </summary>
    Public Sub FillToolBar(ByRef ToolBar As ToolBar, ByVal ToolBarType As TBARTYPE)
        Dim iaItems() As TBARITEM

        Select Case ToolBarType
            Case TBARTYPE.HELP
                iaItems = New TBARITEM() {TBARITEM.HELP}
            Case TBARTYPE.BACK
                iaItems = New TBARITEM() {TBARITEM.BACK}
            Case TBARTYPE.BACKHELP
                iaItems = New TBARITEM() {TBARITEM.BACK, TBARITEM.HELP}
            Case TBARTYPE.BACKHELPLOCK
                iaItems = New TBARITEM() {TBARITEM.BACK, TBARITEM.HELP, TBARITEM.LOCK}
            Case TBARTYPE.BACKADDHELP
                iaItems = New TBARITEM() {TBARITEM.BACK, TBARITEM.ADD, TBARITEM.HELP}
            Case TBARTYPE.BACKADDHELPLOCK
                iaItems = New TBARITEM() {TBARITEM.BACK, TBARITEM.ADD, TBARITEM.HELP, TBARITEM.LOCK}
            Case TBARTYPE.CANCELOKHELP
                iaItems = New TBARITEM() {TBARITEM.CANCEL, TBARITEM.OK, TBARITEM.HELP}
            Case TBARTYPE.CANCELOKHELPLOCK
                iaItems = New TBARITEM() {TBARITEM.CANCEL, TBARITEM.OK, TBARITEM.HELP, TBARITEM.LOCK}
            Case TBARTYPE.HELPEXITLOCK
                iaItems = New TBARITEM() {TBARITEM.HELP, TBARITEM.EXIT, TBARITEM.LOCK}
            Case Else
                iaItems = New TBARITEM() {}
        End Select

        ToolBar.Buttons.Clear()
        ToolBar.ShowToolTips = True

        Dim tbbButton As ToolBarButton
        For Each iItem As TBARITEM In iaItems
            tbbButton = New ToolBarButton
            tbbButton.ImageIndex = iItem
            tbbButton.Text = saToolBarText(iItem)
            tbbButton.ToolTipText = saToolBarText(iItem)
            If iItem = TBARITEM.HELP Then tbbButton.Style = ToolBarButtonStyle.ToggleButton
            ToolBar.Buttons.Add(tbbButton)
        Next

        ' The device shows the toolbar in the menu bar below the screen; here it goes below the
        ' form's panels, and the form grows by its height (once).
        ToolBar.Visible = ToolBar.Buttons.Count > 0
        If ToolBar.Buttons.Count > 0 And ToolBar.Dock <> DockStyle.Bottom Then
            ToolBar.Dock = DockStyle.Bottom
            Dim frmParent As Form = ToolBar.FindForm()
            If Not frmParent Is Nothing Then frmParent.ClientSize = New Size(frmParent.ClientSize.Width, frmParent.ClientSize.Height + ToolBar.Height)
        End If
    End Sub

#End Region

#Region "Sound"

    ''' <summary>
    ''' Acoustic hint for an action, only while sound is on in the settings. The speaker is a
    ''' device: nothing is played here.
    ''' </summary>
    Public Sub SoundHint(ByVal Sound As SOUNDTYPE)
        If clsSettings Is Nothing OrElse Not clsSettings.SOUND Then Exit Sub
    End Sub

#End Region

#Region "Help"

    ''' <summary>
    ''' Shows the help pages (keys of the help text file) in frm_Help. Menu's captions are copied
    ''' into the help's menu bar and ToolBarType gives its toolbar, so it looks like the calling
    ''' screen; Overview adds the summary row after the first page.
    ''' </summary>
    Public Sub ShowHelp(ByVal Menu As Menu, ByVal Images As ImageList, ByVal ToolBarType As TBARTYPE, ByVal Caption As String, _
                        ByVal Texts() As String, ByVal EnableButtons As Boolean, ByVal Overview As Boolean)
        Dim frmHelp As New frm_Help(Texts, Images, Menu, Caption, ToolBarType, EnableButtons, Overview)
        frmHelp.ShowDialog()
        frmHelp.Dispose()
        frmHelp = Nothing
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Lock"

    ''' <summary>
    ''' Locks an open encrypted safe: closes its connection, makes every screen hide its data and
    ''' shows frm_Lock until the right password unlocks it. Does nothing without an open encrypted
    ''' safe or while already locking (the idle timer keeps calling).
    ''' </summary>
    Public Sub Lock()
        If boolLocking Then Exit Sub
        If clsSafe Is Nothing Then Exit Sub
        If Not clsSafe.SAFE Or clsSafe.LOCKED Then Exit Sub

        boolLocking = True
        Try
            If Not clsSafe.SafeLock() Then Exit Sub
            SoundHint(SOUNDTYPE.LOCK)
            RaiseEvent Locked()

            Dim frmLock As frm_Lock
            ' Cancel only closes the lock screen; it comes back until the safe is unlocked.
            Do While clsSafe.LOCKED
                frmLock = New frm_Lock
                frmLock.ShowDialog()
                frmLock.Dispose()
            Loop
            frmLock = Nothing

            RaiseEvent UnLocked()
        Finally
            boolLocking = False
        End Try
    End Sub

    ''' <summary>
    ''' Counts wrong passwords. True (right password) resets the count and returns False. False
    ''' (wrong password) counts one more; the LOCKCOUNTMAX-th in a row locks the program out for
    ''' LOCKMINUTES minutes (Main refuses to start until then), tells the user and ends the
    ''' program. It returns False while the user may try again.
    ''' </summary>
    Public Function LockCount(ByVal PasswordOK As Boolean) As Boolean
        If PasswordOK Then
            iLockCount = 0
            Return False
        End If

        iLockCount += 1
        If iLockCount < LOCKCOUNTMAX Then Return False

        iLockCount = 0
        clsSettings.SetLock(LOCKMINUTES)
        MessageBox.Show(String.Format(intLT.getMessage("msgInf_ProgramLocked"), DateTime.Now.AddMinutes(LOCKMINUTES).ToString("t")), intLT.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        ' Open screens refuse to close while a safe is locked, so the program ends at once.
        If Not clsSafe Is Nothing Then clsSafe.Dispose()
        clsSettings.Dispose()
        Environment.Exit(0)
        Return True
    End Function

#End Region

#Region "Tools"

    ''' <summary>
    ''' Appends the error with its source and time to Error.log in the program folder. Never
    ''' throws.
    ''' </summary>
    Public Sub LogError(ByVal ex As Exception, ByVal Source As String)
        Try
            Dim swLog As New StreamWriter(strAppPath & "\Error.log", True, Encoding.UTF8)
            swLog.WriteLine(DateTime.Now.ToString("s") & " " & Source & ": " & ex.GetType.FullName & ": " & ex.Message)
            swLog.WriteLine(ex.StackTrace)
            swLog.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Escapes text for an XML element or attribute, e.g. "a<b & c" gives "a&lt;b &amp; c".
    ''' </summary>
    Public Function XMLEscape(ByVal Text As String) As String
        If Text Is Nothing Then Return ""
        Return Text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Returns a copy of the image drawn on the colour, so its transparent pixels show the colour
    ''' (and half-transparent ones a blend).
    ''' </summary>
    Public Function FakeTransparency(ByVal Image As Image, ByVal BackColor As Color) As Image
        If Image Is Nothing Then Return Nothing

        Dim bmpResult As New Bitmap(Image.Width, Image.Height)
        Dim grfResult As Graphics = Graphics.FromImage(bmpResult)
        grfResult.Clear(BackColor)
        grfResult.DrawImage(Image, 0, 0, Image.Width, Image.Height)
        grfResult.Dispose()

        Return bmpResult
    End Function

    ''' <summary>
    ''' Reads the colours from the colour file, one "Name=RRGGBB" line each (Back, Menu, Button,
    ''' Table, TableHeader, Selected). A missing file, line or unreadable value keeps the default.
    ''' </summary>
    Public Sub GetColors()
        wkBackColor = clrDefaultBack
        wkMenuColor = clrDefaultMenu
        wkButtonColor = clrDefaultButton
        wkTableColor = clrDefaultTable
        wkTableHeaderColor = clrDefaultTableHeader
        wkSelectedColor = clrDefaultSelected

        If strColorPath Is Nothing OrElse Not File.Exists(strColorPath) Then Exit Sub

        Dim saParts() As String
        Dim iRGB As Integer
        Dim clrValue As Color
        For Each strLine As String In File.ReadAllLines(strColorPath, Encoding.UTF8)
            saParts = strLine.Split("="c)
            If saParts.Length <> 2 Then Continue For
            If Not Integer.TryParse(saParts(1).Trim, Globalization.NumberStyles.HexNumber, Nothing, iRGB) Then Continue For
            clrValue = Color.FromArgb(255, Color.FromArgb(iRGB))

            Select Case saParts(0).Trim
                Case "Back"
                    wkBackColor = clrValue
                Case "Menu"
                    wkMenuColor = clrValue
                Case "Button"
                    wkButtonColor = clrValue
                Case "Table"
                    wkTableColor = clrValue
                Case "TableHeader"
                    wkTableHeaderColor = clrValue
                Case "Selected"
                    wkSelectedColor = clrValue
            End Select
        Next
    End Sub

#End Region

End Module
