Imports System.IO
Imports System.Reflection
Imports myCodes

''' <summary>
''' Sets the program up as modMain.Main does, in a fresh program folder under \tmp (with a copy of
''' the built texts and icons), short of showing the login screen, and answers the modal dialogs
''' (message boxes and forms shown with ShowDialog) that a test runs into.
''' </summary>
Public Module TestEnv

#Region "Program"

    ''' <summary>
    ''' First start in a new program folder: settings database (cls_FirstRun), settings, colours
    ''' and a login form that is created but not shown. Returns the folder.
    ''' </summary>
    Public Function StartProgram() As String
        Dim strBin As String = Path.GetDirectoryName(New Uri(GetType(modMain).Assembly.CodeBase).LocalPath)
        Dim strDir As String = "\tmp\myCodesTest-" & Guid.NewGuid.ToString("N")
        Directory.CreateDirectory(strDir)
        For Each strFolder As String In New String() {"lang", "icons"}
            Directory.CreateDirectory(strDir & "\" & strFolder)
            For Each strFile As String In Directory.GetFiles(Path.Combine(strBin, strFolder))
                File.Copy(strFile, strDir & "\" & strFolder & "\" & Path.GetFileName(strFile))
            Next
        Next

        modMain.strAppPath = strDir
        modMain.strConfigPath = strDir & "\Settings.sdf"
        modMain.strColorPath = strDir & "\Colors.txt"
        modMain.intLT = New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.TEXT, modMain.strLanguageDefault)
        Assert.True(New cls_FirstRun(modMain.strConfigPath).FirstRun())
        modMain.clsSettings = New cls_SettingsDB(modMain.strConfigPath)
        modMain.clsSettings.LoadSettings()
        modMain.GetColors()
        modMain.clsIdleTimer = New cls_IdleTimer(modMain.clsSettings.IDLESECS)
        modMain.frmLogIn = New frm_LogIn
        modMain.clsSafe = Nothing
        Return strDir
    End Function

    Public Sub StopProgram(ByVal strDir As String)
        dlgActions.Clear()
        If Not modMain.clsSafe Is Nothing Then modMain.clsSafe.Dispose()
        modMain.clsSafe = Nothing
        If Not modMain.clsIdleTimer Is Nothing Then modMain.clsIdleTimer.Dispose()
        If Not modMain.frmLogIn Is Nothing Then modMain.frmLogIn.Dispose()
        modMain.frmLogIn = Nothing
        If Not modMain.clsSettings Is Nothing Then modMain.clsSettings.Dispose()
        modMain.clsSettings = Nothing
        Try
            Directory.Delete(strDir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Creates a safe (it becomes the active one) and opens it as modMain.clsSafe, as the login
    ''' does.
    ''' </summary>
    Public Function OpenNewSafe(ByVal strDir As String, ByVal strName As String, ByVal strPassword As String) As Integer
        Dim boolSafe As Boolean = strPassword <> ""
        Dim strFile As String = strDir & "\" & strName & "." & If(boolSafe, modMain.strExtensionDatabaseSafe, modMain.strExtensionDatabaseUnSafe)
        Assert.True(modMain.clsSettings.SafeCreate(strName, strFile, boolSafe, strPassword))
        Dim strPath As String = ""
        Dim iID As Integer
        modMain.clsSettings.SafeGetActive(strPath, boolSafe, iID)
        modMain.clsSafe = New cls_SafeDB(strPath, iID)
        If boolSafe Then
            Assert.True(modMain.clsSafe.SafeOpen(strPassword))
        Else
            Assert.True(modMain.clsSafe.SafeOpen())
        End If
        Return iID
    End Function

    ''' <summary>
    ''' Puts an xdg-open first on PATH that writes what it is handed to Opened.txt in strDir, and
    ''' returns a function that waits (up to 10 s) for that text.
    ''' </summary>
    Public Function FakeXdgOpen(ByVal strDir As String) As Func(Of String)
        Dim strBin As String = strDir.Replace("\", "/") & "/bin"
        Directory.CreateDirectory(strBin)
        File.WriteAllText(strBin & "/xdg-open", "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > " & strBin & "/Opened.txt" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & strBin & "/xdg-open").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", strBin & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return Function()
                   For i As Integer = 1 To 100
                       If File.Exists(strBin & "/Opened.txt") Then Return File.ReadAllText(strBin & "/Opened.txt")
                       Threading.Thread.Sleep(100)
                   Next
                   Return ""
               End Function
    End Function

#End Region

#Region "Driving the screens"

    Private dlgActions As New Queue(Of Action(Of Form))
    Private tmrDialogs As Timer
    Private frmLastHandled As Form

    ''' <summary>
    ''' The next modal dialog that opens (a message box or a form) is handed to the action, which
    ''' fills it and closes it. Actions run in the order they were queued, each on its own dialog.
    ''' </summary>
    Public Sub OnDialog(ByVal actDialog As Action(Of Form))
        dlgActions.Enqueue(actDialog)
        If tmrDialogs Is Nothing Then
            tmrDialogs = New Timer
            tmrDialogs.Interval = 100
            AddHandler tmrDialogs.Tick, AddressOf DialogTick
        End If
        tmrDialogs.Enabled = True
    End Sub

    ''' <summary>Answers the next message box with the button of that text (OK, Yes, No, Cancel).</summary>
    Public Sub Answer(ByVal strButton As String)
        OnDialog(Sub(frm) ClickButton(frm, strButton))
    End Sub

    ''' <summary>Number of dialog actions not used yet.</summary>
    Public ReadOnly Property PendingDialogs() As Integer
        Get
            Return dlgActions.Count
        End Get
    End Property

    Private Sub DialogTick(ByVal sender As Object, ByVal e As EventArgs)
        If dlgActions.Count = 0 Then
            tmrDialogs.Enabled = False
            Return
        End If
        Dim frmTop As Form = Nothing
        For Each frm As Form In Application.OpenForms
            If frm.Modal AndAlso frm.Visible Then frmTop = frm
        Next
        If frmTop Is Nothing OrElse frmTop Is frmLastHandled Then Return
        frmLastHandled = frmTop
        ' Run outside the tick, so that the timer goes on ticking in the dialogs the action opens.
        Dim actDialog As Action(Of Form) = dlgActions.Dequeue()
        frmTop.BeginInvoke(actDialog, frmTop)
    End Sub

    ''' <summary>Clicks the button whose text (without the access key mark) is strText.</summary>
    Public Sub ClickButton(ByVal frm As Control, ByVal strText As String)
        For Each ctl As Control In frm.Controls
            If TypeOf ctl Is Button AndAlso ctl.Text.Replace("&", "") = strText Then
                DirectCast(ctl, Button).PerformClick()
                Return
            End If
            ClickButton(ctl, strText)
        Next
    End Sub

    ''' <summary>The text of a message box (its label), for asserting which message came.</summary>
    Public Function DialogText(ByVal frm As Form) As String
        Dim fiText As FieldInfo = frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If Not fiText Is Nothing Then Return CStr(fiText.GetValue(frm))
        Return frm.Text
    End Function

    ''' <summary>Clicks the toolbar button with that image index, as a user's tap does.</summary>
    Public Sub ClickToolBar(ByVal frm As Form, ByVal iItem As modMain.TBARITEM)
        Dim tbar As ToolBar = FindControls(Of ToolBar)(frm)(0)
        For Each tbb As ToolBarButton In tbar.Buttons
            If tbb.ImageIndex = iItem Then
                GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tbar, New Object() {New ToolBarButtonClickEventArgs(tbb)})
                Return
            End If
        Next
        Throw New InvalidOperationException("no toolbar button " & iItem.ToString)
    End Sub

    Public Function FindControls(Of T As Control)(ByVal ctlParent As Control) As List(Of T)
        Dim lstFound As New List(Of T)
        For Each ctl As Control In ctlParent.Controls
            If TypeOf ctl Is T Then lstFound.Add(DirectCast(ctl, T))
            lstFound.AddRange(FindControls(Of T)(ctl))
        Next
        Return lstFound
    End Function

    ''' <summary>A form's private field, by name.</summary>
    Public Function Field(ByVal obj As Object, ByVal strName As String) As Object
        Return obj.GetType.GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

#End Region

End Module
