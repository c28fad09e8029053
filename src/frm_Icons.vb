Option Strict Off
Option Explicit On

Public Class frm_Icons : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'Designer-Unterstützung ist für die Arbeit mit dem Windows Form Designer erforderlich.
        InitializeComponent()

        'FÜgen Sie Initialisierungen nach dem Aufruf von InitializeComponent() ein.

    End Sub

    Private ToolBarType As TBARTYPE

#End Region

    Private clsHelper As New int_pW_Helper
    Private limgIcons As New ImageList
    Private strarrIcons() As String

    Friend strIconName As String = ""

    Private Sub frm_Icons_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim llist As OpenNETCF.Windows.Forms.ListBoxEx

        Cursor.Current = Cursors.WaitCursor

        ' Locked hides the icon panel and UnLocked shows it again, so the list cannot be seen
        ' while the screen is locked.
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen

        LoadText()
        LoadColors()

        FillToolBar(tbarMain, ToolBarType)

        ' LoadIcons fills limgIcons and returns the matching names; the loop below relies on name
        ' i belonging to image i.
        strarrIcons = clsHelper.LoadIcons(limgIcons, Nothing, Nothing)

        llist = Me.lbxIcons

        llist.ImageList = limgIcons
        ' The "none" entry takes list index 0, so icon i always sits at list index i+1.
        llist.Items.Add(intLT.getMessage("lblNoneOfAvailableIcons"))

        For i = 0 To limgIcons.Images.Count - 1
            llist.Items.Add(New OpenNETCF.Windows.Forms.ListItem(strarrIcons(i), i))
            ' The icon named by strIconName is preselected; if strIconName equals strarrIcons(2),
            ' SelectedIndex becomes 3.
            If strarrIcons(i) = strIconName Then llist.SelectedIndex = i + 1
        Next

        ' With no match, including an empty name, the "none" entry is selected.
        If llist.SelectedIndex = -1 Then llist.SelectedIndex = 0

        llist.EnsureVisible(llist.SelectedIndex)

        ' Sized for 11 rows of 20 pixels plus 13, giving 233. When the list holds more than 11
        ' entries, the "none" entry included, pnlLine is narrowed to 228; otherwise it spans the
        ' full 240.
        llist.Height = 11 * 20 + 13
        If llist.Items.Count > 11 Then
            Me.pnlLine.Width = 240 - 12
        Else
            Me.pnlLine.Width = 240
        End If
        ' The designer leaves the list hidden, so it only appears once it is filled and sized.
        llist.Visible = True

        llist = Nothing

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub LockScreen()
        Try
            Me.pnlIcons.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UnlockScreen()
        Try
            Me.pnlIcons.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlIcons.BackColor = wkBackColor
        Me.pnlLine.BackColor = wkBackColor
        Me.lbxIcons.BackColor = wkBackColor
        Me.lbxIcons.EvenItemColor = wkBackColor
    End Sub

    Private Sub LoadText()
        Me.lblIconsCaption.Text = intLT.getMessage("lblIconsCaption")
    End Sub

#Region " ToolBar and Menu Events "

    ''' <summary>
    ''' Callers pass the toolbar layout and the currently chosen icon name, which Load preselects.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE, Optional ByVal Icon As String = "")
        Me.New()
        Me.ToolBarType = ToolBarType
        Me.strIconName = Icon
    End Sub

    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by ImageIndex rather than position; Back accepts.
        Select Case e.Button.ImageIndex
            Case TBARITEM.BACK
                Me.DialogResult = DialogResult.OK
            Case TBARITEM.HELP
                Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' The help for the lock button is only listed when clsSafe.SAFE is set.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", _
                             New String() {"Help_Icons1", _
                                           "Help_Icons2", _
                                           "Help_cmdBack", _
                                           "Help_cmdHelp", _
                                           "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", _
                             New String() {"Help_Icons1", _
                                           "Help_Icons2", _
                                           "Help_cmdBack", _
                                           "Help_cmdHelp"}, False, False)
                End If

                ' This clears the pushed state of the button at position 1.
                tbarMain.Buttons(1).Pushed = False
            Case TBARITEM.LOCK
                Lock()
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' A single tap accepts the current selection and starts closing the form.
    ''' </summary>
    Private Sub lbxIcons_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxIcons.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frm_Icons_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While locked, every close is cancelled with a sound, including one started by setting
        ' DialogResult.
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            ' Only indices 1 to Images.Count name an icon. The "none" entry (0) or no selection
            ' (-1) returns an empty name. Index 3, for example, returns the text of
            ' strarrIcons(2).
            If Not (Me.lbxIcons.SelectedIndex < 1 Or Me.lbxIcons.SelectedIndex > Me.limgIcons.Images.Count) Then
                strIconName = Me.lbxIcons.Items(Me.lbxIcons.SelectedIndex).Text
            Else
                strIconName = ""
            End If
            Cursor.Current = Cursors.Default
        End If
    End Sub
End Class
