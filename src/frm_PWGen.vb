Partial Public Class frm_PWGen
    ''' <summary>
    ''' Chooses the toolbar layout that FillToolBar builds on Load; only the Friend constructor sets
    ''' it, so the parameterless constructor leaves the enum at its default value.
    ''' </summary>
    Private ToolBarType As TBARTYPE
    Private clsHelper As New int_pW_Helper
    ''' <summary>
    ''' Holds the result of the last Generate tap; tapping the password row copies this field, not
    ''' the row's displayed text.
    ''' </summary>
    Public strGeneratedPassword As String

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first so the controls exist before the toolbar type
    ''' is stored.
    ''' </summary>
    Friend Sub New(ByVal ToolBarType As TBARTYPE)
        Me.New()
        Me.ToolBarType = ToolBarType
    End Sub

    Private Sub frm_PWGen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        AddHandler Locked, AddressOf LockScreen
        AddHandler UnLocked, AddressOf UnlockScreen
        ' LoadText must run before the SelectedIndex assignments below, because it is what fills
        ' both combo boxes, which start out empty.
        LoadText()
        LoadColors()
        FillToolBar(tbarMain, ToolBarType)
        ' The digit list starts at 3, so index 13 selects "16" (3 + 13) as the default length.
        CType(dtvPWGen.Items("dtvcbxDigits"), Resco.Controls.ItemComboBox).SelectedIndex = 13
        ' Index 6 is the seventh type entry added in LoadText, the mixed-case alphanumeric set.
        CType(dtvPWGen.Items("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex = int_pW_Helper.PWGENTYPE.AlphaNumMixed
        ' The password row stays hidden until a generation returns a non-empty string.
        dtvPWGen.Items("dtvlnkPassword").Visible = False
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

#Region "Locking"
    Private Sub LockScreen()
        ' Any exception raised while hiding or showing the panel is swallowed, so a lock
        ' notification never propagates an error out of the handler.
        Try
            Me.pnlPWGen.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UnlockScreen()
        Try
            Me.pnlPWGen.Visible = True
        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Sub LoadColors()
        Me.BackColor = wkBackColor
        Me.pnlCaption.BackColor = wkMenuColor
        Me.pnlPWGen.BackColor = wkBackColor
        Me.dtvPWGen.BackColor = wkBackColor
        Me.dtvPWGen.Items.Item("dtvlnkGenerate").TextBackColor = wkButtonColor
    End Sub

    Private Sub LoadText()
        Dim i As Integer
        With intLT
            Me.lblPWGenCaption.Text = .getMessage("lblPWGenCaption")
            Me.dtvPWGen.Items.Item("dtvcbxDigits").Label = .getMessage("dtvPWGencbxDigits")
            ' Adds 30 entries, "3" through "32", so a list index always equals the length minus 3.
            For i = 3 To 32
                CType(Me.dtvPWGen.Items.Item("dtvcbxDigits"), Resco.Controls.ItemComboBox).Add(i.ToString)
            Next
            Me.dtvPWGen.Items.Item("dtvcbxType").Label = .getMessage("dtvPWGencbxType")
            ' The order of these Adds matters: the item-click handler casts SelectedIndex straight
            ' to int_pW_Helper.PWGENTYPE, so entry n maps to the enum value n.
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_Numeric"))
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphaUpper"))
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphaLower"))
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphaMixed"))
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphaNumUpper"))
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphaNumLower"))
            CType(Me.dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).Add(.getMessage("dtvPWGencbxType_AlphaNumMixed"))
            Me.dtvPWGen.Items.Item("dtvlnkGenerate").Text = .getMessage("dtvPWGenlnkGenerate")
            Me.dtvPWGen.Items.Item("dtvlnkPassword").Label = .getMessage("dtvPWGenlnkPassword")
        End With
    End Sub

#Region "ButtonClick"
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick
        ' Buttons are told apart by image index rather than position; setting DialogResult on Back
        ' asks the form to close, which the Closing handler may still cancel.
        Select Case e.Button.ImageIndex
            Case TBARITEM.BACK
                Me.DialogResult = DialogResult.OK
            Case TBARITEM.HELP
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                SoundHint(SOUNDTYPE.MENUOPEN)
                ' The lock help topic is listed only in safe mode, matching the toolbar that
                ' has a lock button.
                If clsSafe.SAFE Then
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELPLOCK, "lblHelpCaption", New String() {"Help_PWGen1", "Help_PWGen2", "Help_PWGen3", "Help_PWGen4", "Help_PWGen5", "Help_cmdBack", "Help_cmdHelp", "Help_cmdLock"}, False, False)
                Else
                    ShowHelp(Nothing, frmLogIn.limgSmall, TBARTYPE.BACKHELP, "lblHelpCaption", New String() {"Help_PWGen1", "Help_PWGen2", "Help_PWGen3", "Help_PWGen4", "Help_PWGen5", "Help_cmdBack", "Help_cmdHelp"}, False, False)
                End If
                ' Assumes the help button sits at position 1 and clears its pushed state once help
                ' has closed.
                tbarMain.Buttons(1).Pushed = False
            Case TBARITEM.LOCK
                Lock()
        End Select
    End Sub
#End Region

    Private Sub dtvPWGen_ItemClick(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvPWGen.ItemClick
        Select Case e.Name
            Case "dtvlnkGenerate"
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' The length comes from the digit combo's text via CInt, so "16" gives 16; an
                ' empty result leaves the password row as it was.
                strGeneratedPassword = clsHelper.PWGen(CInt(dtvPWGen.Items.Item("dtvcbxDigits").Text), CType(CType(dtvPWGen.Items.Item("dtvcbxType"), Resco.Controls.ItemComboBox).SelectedIndex, int_pW_Helper.PWGENTYPE))
                If Not strGeneratedPassword = "" Then
                    dtvPWGen.Items.Item("dtvlnkPassword").Visible = True
                    dtvPWGen.Items.Item("dtvlnkPassword").Text = strGeneratedPassword
                End If
                System.Windows.Forms.Cursor.Current = Cursors.Default
            Case "dtvlnkPassword"
                SoundHint(SOUNDTYPE.MENUOPEN)
                OpenNETCF.Windows.Forms.Clipboard.SetClipboardText(strGeneratedPassword)
        End Select
    End Sub

    Private Sub frm_PWGen_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While the safe is locked the close is cancelled with a disabled sound, so the form can
        ' only close after unlocking, and the helper is released only then.
        If clsSafe.LOCKED Then
            SoundHint(SOUNDTYPE.DISABLED)
            e.Cancel = True
        Else
            clsHelper = Nothing
        End If
    End Sub

End Class
