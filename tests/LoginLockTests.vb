' Exercises the login screen, the lock screen and Sub Main of modMain in-process, reading the
' private wrong-password counter through reflection. Each test starts the program environment,
' creates a safe and queues handlers for the screens and messages in the order they will appear.
' It then triggers the action, and nested handlers follow modal chains such as main screen, lock
' screen, error message and lock screen again. The Sub Main tests build a settings database beside
' the program assembly and hand modMain's objects back before Main runs. EndMain then detaches
' Main's idle-lock handlers. The idle test moves the real pointer through X11 so the idle timer
' sees actual input.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports myCodes

''' <summary>
''' Login to a plain or encrypted safe, the count of wrong passwords and the lock-out at the start,
''' the lock with frm_Lock and the idle lock. The third wrong password in a row ends the program
''' (Environment.Exit), so no test reaches it in-process.
''' </summary>
<Collection("modMain")>
Public Class LoginLockTests

    ''' <summary>
    ''' With Xlib, XOpenDisplay with a null name opens the default display. XWarpPointer with no
    ''' source window and a zero source rectangle moves the pointer to coordinates in the
    ''' destination window, here the root window, i.e. screen coordinates.
    ''' </summary>
    Private Declare Function XOpenDisplay Lib "libX11" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XWarpPointer Lib "libX11" (ByVal display As IntPtr, ByVal src As IntPtr, ByVal dest As IntPtr, ByVal srcX As Integer, ByVal srcY As Integer, ByVal srcW As UInteger, ByVal srcH As UInteger, ByVal x As Integer, ByVal y As Integer) As Integer
    Private Declare Function XCloseDisplay Lib "libX11" (ByVal display As IntPtr) As Integer

    Private Shared Function WrongCount() As Integer
        ' iLockCount is private and shared in modMain, so it is read through reflection with
        ' NonPublic Or Static. GetValue takes Nothing because the field belongs to no instance.
        Return CInt(GetType(modMain).GetField("iLockCount", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
    End Function

    ''' <summary>Types the password into the login screen and taps Log in; the message that comes.</summary>
    Private Shared Function LogIn(ByVal strPassword As String) As String
        Dim strMessage As String = Nothing
        ' Writes straight into the password item instead of simulating keys; the text is read when
        ' Log in is clicked.
        modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = strPassword
        ' Queued before the click, so a message raised by the login is answered with OK and its
        ' text kept. When no message comes, the function returns Nothing.
        TestEnv.OnDialog(Sub(msg)
                             strMessage = TestEnv.DialogText(msg)
                             TestEnv.ClickButton(msg, "OK")
                         End Sub)
        modMain.frmLogIn.cmdLogIn.PerformClick()
        Return strMessage
    End Function

    <Fact>
    Public Sub LogIn_EncryptedSafe_RefusesEmptyAndWrongPassword_OpensWithTheRightOne()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Assert.True(modMain.clsSettings.SafeCreate("t2Enc", strDir & "\t2Enc.mcs", True, "pw"))
            ' LockCount(True) runs before the first attempt. The checks below read the counter
            ' after each attempt.
            modMain.LockCount(True)
            modMain.frmLogIn.Show()
            Application.DoEvents()

            ' Trace: an empty password only brings msgInf_PasswordNotSupplied and leaves the count
            ' at 0. "bad" is a real wrong attempt, which raises the count to 1 and empties the
            ' password field.
            Assert.Equal(modMain.intLT.getMessage("msgInf_PasswordNotSupplied"), LogIn(""))
            Assert.Equal(0, WrongCount())
            Assert.Equal(modMain.intLT.getMessage("msgErr_WrongPassword"), LogIn("bad"))
            Assert.Equal(1, WrongCount())
            Assert.Equal("", modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text)

            Dim boolOpen As Boolean = False
            ' The main screen opens modally from the login click. Its handler records whether it
            ' is frm_Main with an encrypted (SAFE) safe, then presses Exit so PerformClick can
            ' return.
            TestEnv.OnDialog(Sub(frm)
                                 boolOpen = TypeOf frm Is frm_Main AndAlso modMain.clsSafe.SAFE
                                 TestEnv.ClickToolBar(frm, TBARITEM.EXIT)
                             End Sub)
            modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = "pw"
            modMain.frmLogIn.cmdLogIn.PerformClick()
            Assert.True(boolOpen)
            ' The right password brings the counter back to 0 after the earlier wrong attempt.
            Assert.Equal(0, WrongCount())
            ' Leaving the main screen with Exit released the safe, so modMain.clsSafe is Nothing
            ' again.
            Assert.Null(modMain.clsSafe)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub LogIn_PlainSafe_OpensWithoutPassword()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            Assert.True(modMain.clsSettings.SafeCreate("t2Plain", strDir & "\t2Plain.mcu", False, ""))
            modMain.frmLogIn.Show()
            Application.DoEvents()
            ' A plain safe hides the password field, so Log in opens it without any typed text.
            Assert.False(modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Visible)

            Dim boolOpen As Boolean = False
            TestEnv.OnDialog(Sub(frm)
                                 ' Same pattern as for the encrypted safe, but this time SAFE must
                                 ' be False.
                                 boolOpen = TypeOf frm Is frm_Main AndAlso Not modMain.clsSafe.SAFE
                                 TestEnv.ClickToolBar(frm, TBARITEM.EXIT)
                             End Sub)
            modMain.frmLogIn.cmdLogIn.PerformClick()
            Assert.True(boolOpen)
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

    <Fact>
    Public Sub Lock_HidesTheScreens_RefusesAWrongPassword_UnlocksWithTheRightOne()
        Dim strDir As String = TestEnv.StartProgram()
        Try
            TestEnv.OpenNewSafe(strDir, "t2Lock", "pw")
            modMain.LockCount(True)
            Dim frmMain As New frm_Main(TBARTYPE.HELPEXITLOCK)
            Dim boolHidden As Boolean = False
            Dim strMessage As String = Nothing
            Dim boolShownAgain As Boolean = False
            ' The handlers follow the modal order: main screen, lock screen, wrong-password
            ' message, then a second lock screen that takes "pw". Each handler is queued before
            ' the action that opens the next screen.
            TestEnv.OnDialog(Sub(frm)
                                 TestEnv.OnDialog(Sub(frmLock)
                                                      ' Taken on the lock screen: while locked, the main
                                                      ' screen's panel must be hidden.
                                                      boolHidden = TypeOf frmLock Is frm_Lock AndAlso Not frmMain.pnlMain.Visible
                                                      DirectCast(frmLock, frm_Lock).dtvLock.Items("dtvtxtPassword").Text = "bad"
                                                      TestEnv.OnDialog(Sub(msg)
                                                                           strMessage = TestEnv.DialogText(msg)
                                                                           TestEnv.ClickButton(msg, "OK")
                                                                           ' After the message a fresh lock screen appears, and
                                                                           ' this handler unlocks it with the right password.
                                                                           TestEnv.OnDialog(Sub(frmAgain)
                                                                                                DirectCast(frmAgain, frm_Lock).dtvLock.Items("dtvtxtPassword").Text = "pw"
                                                                                                DirectCast(frmAgain, frm_Lock).cmdLogIn.PerformClick()
                                                                                            End Sub)
                                                                       End Sub)
                                                      DirectCast(frmLock, frm_Lock).cmdLogIn.PerformClick()
                                                  End Sub)
                                 ' The Lock click returns only after the whole chain has run and
                                 ' the safe is unlocked. The next line can therefore expect the
                                 ' main panel visible and LOCKED False.
                                 TestEnv.ClickToolBar(frm, TBARITEM.LOCK)
                                 boolShownAgain = frmMain.pnlMain.Visible AndAlso Not modMain.clsSafe.LOCKED
                                 TestEnv.ClickToolBar(frm, TBARITEM.EXIT)
                             End Sub)
            frmMain.ShowDialog()
            frmMain.Dispose()

            Assert.True(boolHidden)
            Assert.Equal(modMain.intLT.getMessage("msgErr_WrongPassword"), strMessage)
            Assert.True(boolShownAgain)
            ' A wrong password on the lock screen followed by the right one leaves the counter at
            ' 0.
            Assert.Equal(0, WrongCount())
        Finally
            TestEnv.StopProgram(strDir)
        End Try
    End Sub

#Region "Sub Main"

    ''' <summary>
    ''' Sub Main uses the settings database beside the program: made here with a safe "t2Main"
    ''' (password "pw") in strDir. Returns the program folder.
    ''' </summary>
    Private Shared Function MainFolder(ByVal strDir As String) As String
        ' CodeBase is a file URI of the assembly holding modMain. LocalPath turns it into a file
        ' path, so the folder found is the one Main reads Settings.sdf from.
        Dim strBin As String = Path.GetDirectoryName(New Uri(GetType(modMain).Assembly.CodeBase).LocalPath)
        ' FirstRun creates the settings database at that path. The safe t2Main is then registered
        ' through a separate cls_SettingsDB, which is disposed before Main opens the file.
        Assert.True(New cls_FirstRun(strBin & "\Settings.sdf").FirstRun())
        Dim clsSDB As New cls_SettingsDB(strBin & "\Settings.sdf")
        Assert.True(clsSDB.SafeCreate("t2Main", strDir & "\t2Main.mcs", True, "pw"))
        clsSDB.Dispose()
        ' modMain's login screen, settings and idle timer are released, and frmLogIn is set to
        ' Nothing, before Main runs. The lock-out test relies on frmLogIn still being Nothing when
        ' Main refuses to start.
        modMain.frmLogIn.Dispose()
        modMain.frmLogIn = Nothing
        modMain.clsSettings.Dispose()
        modMain.clsIdleTimer.Dispose()
        Return strBin
    End Function

    ''' <summary>Undoes what Sub Main set up: the idle lock's handlers and the settings file.</summary>
    Private Shared Sub EndMain(ByVal strBin As String, ByVal strDir As String)
        ' AppTimeout and StandBy are shared events, so handlers left attached would go on calling
        ' modMain.Lock in later tests of the collection.
        RemoveHandler cls_IdleTimer.AppTimeout, AddressOf modMain.Lock
        RemoveHandler cls_IdleTimer.StandBy, AddressOf modMain.Lock
        ' Puts back the long idle interval that the idle test lowers to 2 seconds.
        modMain.clsIdleTimer.INTERVAL = 3600
        TestEnv.StopProgram(strDir)
        ' Removes the settings database beside the program, so the next Sub Main test builds it
        ' anew through FirstRun.
        File.Delete(strBin & "\Settings.sdf")
    End Sub

    <Fact>
    Public Sub Main_RefusesToStartWhileLockedOut()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strBin As String = MainFolder(strDir)
        Try
            Dim clsSDB As New cls_SettingsDB(strBin & "\Settings.sdf")
            ' SetLock(5) stores a lock-out of about five minutes. The later range check expects
            ' UNLOCKTIME between now plus 4 and now plus 5 minutes.
            Assert.True(clsSDB.SetLock(5))
            clsSDB.Dispose()

            Dim strMessage As String = Nothing
            TestEnv.OnDialog(Sub(msg)
                                 strMessage = TestEnv.DialogText(msg)
                                 TestEnv.ClickButton(msg, "OK")
                             End Sub)
            ' A Main that went on would run the login screen: close it, so that the test fails.
            Dim tmrGuard As New Timer With {.Interval = 5000, .Enabled = True}
            ' The Tick lambda checks for Nothing because on the expected path frmLogIn is never
            ' created.
            AddHandler tmrGuard.Tick, Sub() If Not modMain.frmLogIn Is Nothing Then modMain.frmLogIn.Close()
            ' Main shows the lock-out message, which the queued handler answers, and it must
            ' return without creating frmLogIn.
            modMain.Main()
            tmrGuard.Dispose()

            Assert.Null(modMain.frmLogIn)
            Assert.InRange(modMain.clsSettings.UNLOCKTIME, DateTime.Now.AddMinutes(4), DateTime.Now.AddMinutes(5))
            ' The message embeds the unlock time in the short time pattern "t" through
            ' String.Format, e.g. "14:35" in a 24-hour culture.
            Assert.Equal(String.Format(modMain.intLT.getMessage("msgInf_ProgramLocked"), modMain.clsSettings.UNLOCKTIME.ToString("t")), strMessage)
            ' Main has closed the settings already.
            modMain.clsSettings = Nothing
        Finally
            EndMain(strBin, strDir)
        End Try
    End Sub

    ''' <summary>
    ''' Started by Sub Main: the idle time locks the open encrypted safe; pointer moves over the
    ''' main screen (real input through the display, while its own message loop runs) put it off.
    ''' </summary>
    <Fact>
    Public Sub Main_IdleTimeLocksTheOpenSafe_InputPutsItOff()
        Dim strDir As String = TestEnv.StartProgram()
        Dim strBin As String = MainFolder(strDir)
        ' Pointer moves come every 250 ms. Over 3 seconds of input that is about a dozen moves.
        Dim tmrInput As New Timer With {.Interval = 250}
        ' Fallback timer: 10 seconds leaves room for 3 seconds of input plus the 2-second idle
        ' interval.
        Dim tmrEnd As New Timer With {.Interval = 10000}
        Try
            Dim dtInputEnd, dtLastInput As DateTime
            ' Set only by the lock handler. Without a lock, boolHidden stays False and the first
            ' assert fails.
            Dim dtLocked As DateTime = DateTime.MaxValue
            Dim boolHidden As Boolean = False
            Dim frmMain As frm_Main = Nothing
            Dim i As Integer = 0

            AddHandler tmrInput.Tick, Sub()
                                          ' Enabled is updated first, so the tick that finds the
                                          ' input time over still makes one last move and then
                                          ' stops. dtLastInput therefore marks the final move.
                                          tmrInput.Enabled = DateTime.Now < dtInputEnd
                                          Dim ptrDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)
                                          ' i Mod 2 alternates the target between client points
                                          ' (60, 200) and (80, 200), so each warp moves the
                                          ' pointer. PointToScreen converts the point to
                                          ' root-window coordinates.
                                          Dim ptTo As Point = frmMain.PointToScreen(New Point(60 + 20 * (i Mod 2), 200))
                                          XWarpPointer(ptrDisplay, IntPtr.Zero, XDefaultRootWindow(ptrDisplay), 0, 0, 0, 0, ptTo.X, ptTo.Y)
                                          ' The display is opened and closed on every tick, so no
                                          ' X connection outlives a tick.
                                          XCloseDisplay(ptrDisplay)
                                          dtLastInput = DateTime.Now
                                          i += 1
                                      End Sub
            ' Without a lock the main screen is left after 10 seconds, so that the test fails.
            AddHandler tmrEnd.Tick, Sub()
                                        tmrEnd.Enabled = False
                                        TestEnv.ClickToolBar(frmMain, TBARITEM.EXIT)
                                    End Sub
            ' On frm_Lock: note the time and the hidden main screen, unlock, leave the main screen.
            Dim actLock As Action(Of Form) = Sub(frmLock)
                                                 dtLocked = DateTime.Now
                                                 ' tmrEnd is stopped first so it cannot press Exit on
                                                 ' the main screen while the lock screen is up.
                                                 tmrEnd.Enabled = False
                                                 boolHidden = TypeOf frmLock Is frm_Lock AndAlso Not frmMain.pnlMain.Visible
                                                 ' Queued before the unlock click, so the screen that
                                                 ' follows the unlock is closed with Exit, which ends
                                                 ' the main screen.
                                                 TestEnv.OnDialog(Sub(frm) TestEnv.ClickToolBar(frm, TBARITEM.EXIT))
                                                 DirectCast(frmLock, frm_Lock).dtvLock.Items("dtvtxtPassword").Text = "pw"
                                                 DirectCast(frmLock, frm_Lock).cmdLogIn.PerformClick()
                                             End Sub
            ' On frm_Main: pointer moves for 3 seconds, then none.
            Dim actMain As Action(Of Form) = Sub(frm)
                                                 frmMain = DirectCast(frm, frm_Main)
                                                 ' actLock is queued once the main screen exists, so
                                                 ' it handles the next screen that appears, the lock
                                                 ' screen.
                                                 TestEnv.OnDialog(actLock)
                                                 ' Input runs until three seconds after the main
                                                 ' screen appears. The lock should then follow about
                                                 ' two seconds after the last move.
                                                 dtInputEnd = DateTime.Now.AddSeconds(3)
                                                 tmrInput.Enabled = True
                                                 tmrEnd.Enabled = True
                                             End Sub
            ' Once the login screen shows: idle time 2 seconds, log in.
            Dim tmrStart As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler tmrStart.Tick, Sub()
                                          tmrStart.Enabled = False
                                          ' A 2-second idle interval keeps the test short; EndMain
                                          ' later sets 3600 again.
                                          modMain.clsIdleTimer.INTERVAL = 2
                                          modMain.frmLogIn.dtvLogIn.Items("dtvtxtPassword").Text = "pw"
                                          TestEnv.OnDialog(actMain)
                                          ' PerformClick opens the main screen modally and returns
                                          ' only after it is left. Close then ends the login
                                          ' screen so that Main returns.
                                          modMain.frmLogIn.cmdLogIn.PerformClick()
                                          modMain.frmLogIn.Close()
                                      End Sub
            ' Main runs the program's message loop, so the timers above tick inside this call.
            modMain.Main()
            tmrStart.Dispose()

            Assert.True(boolHidden)
            ' A lock after input ended shows that the moves postponed it. The 1.5 to 4 second
            ' range fits the 2-second interval, e.g. last move at 3.1 s and lock at 5.2 s gives
            ' 2.1 s.
            Assert.True(dtLocked > dtInputEnd)
            Assert.InRange((dtLocked - dtLastInput).TotalSeconds, 1.5, 4)
        Finally
            tmrInput.Dispose()
            tmrEnd.Dispose()
            EndMain(strBin, strDir)
        End Try
    End Sub

#End Region

End Class
