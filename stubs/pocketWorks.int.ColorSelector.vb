' Stand-in for the maker's colour-selector library pocketWorks.int.ColorSelector: the dialog
' frm_pWColorSelector in which the user picks the program's six colours, saved as the colour file
' the program reads at start and after OK. Called members only.

Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace pocketWorks.int.ColorSelector

    ''' <summary>
    ''' Lists the six colours (background, menu, buttons, table, table header, selection) with a
    ''' swatch each; a click on an entry opens a colour dialog for it. OK writes the colour file,
    ''' one line "Name=RRGGBB" (hex) per colour, UTF-8, and returns DialogResult.OK. Only colours
    ''' read from the file or picked here are written, so a colour never set keeps the program's
    ''' default; Default empties the list, so every colour goes back to the program's default.
    ''' </summary>
    Public Class frm_pWColorSelector
        Inherits Form

#Region " Declares "

        ''' <summary>
        ''' Names in the colour file and the texts shown for them, in the same order.
        ''' </summary>
        Private ReadOnly saNames() As String = New String() {"Back", "Menu", "Button", "Table", "TableHeader", "Selected"}
        Private ReadOnly saTexts() As String = New String() {"Background", "Menu", "Buttons", "Table", "Table header", "Selection"}

        Private strColorPath As String
        ''' <summary>
        ''' The colours known so far, by file name; a missing name means the program's default.
        ''' </summary>
        Private dicColors As New Dictionary(Of String, Color)

        Private lblCaption As Label
        Private pnlSwatches() As Panel
        Private cmdColors() As Button
        Private WithEvents cmdDefault As Button
        Private WithEvents cmdOK As Button
        Private WithEvents cmdCancel As Button

#End Region

#Region " Constructor "

        ''' <summary>
        ''' colorPath is the colour file to read and to write on OK; backColor is the program's
        ''' present background colour, used for the dialog itself.
        ''' </summary>
        Public Sub New(ByVal colorPath As String, ByVal backColor As Color)
            MyBase.New()
            Me.strColorPath = colorPath

            ReadColors()
            InitializeComponent(backColor)
            ShowColors()
        End Sub

        Private Sub InitializeComponent(ByVal clrBack As Color)
            Dim i As Integer

            Me.SuspendLayout()

            Me.lblCaption = New Label
            Me.lblCaption.Font = New Font("Tahoma", 10.0!, FontStyle.Bold)
            Me.lblCaption.Location = New Point(2, 8)
            Me.lblCaption.Size = New Size(236, 20)
            Me.lblCaption.Text = "Colours"
            Me.lblCaption.TextAlign = ContentAlignment.TopCenter
            Me.Controls.Add(Me.lblCaption)

            ReDim pnlSwatches(saNames.Length - 1)
            ReDim cmdColors(saNames.Length - 1)
            For i = 0 To saNames.Length - 1
                pnlSwatches(i) = New Panel
                pnlSwatches(i).BorderStyle = BorderStyle.FixedSingle
                pnlSwatches(i).Location = New Point(8, 40 + i * 32)
                pnlSwatches(i).Size = New Size(40, 26)
                Me.Controls.Add(pnlSwatches(i))

                cmdColors(i) = New Button
                cmdColors(i).Location = New Point(56, 40 + i * 32)
                cmdColors(i).Size = New Size(176, 26)
                cmdColors(i).TextAlign = ContentAlignment.MiddleLeft
                ' The index of the colour travels in the Tag to the shared click handler.
                cmdColors(i).Tag = i
                AddHandler cmdColors(i).Click, AddressOf cmdColor_Click
                Me.Controls.Add(cmdColors(i))
            Next

            Me.cmdDefault = New Button
            Me.cmdDefault.Location = New Point(8, 240)
            Me.cmdDefault.Size = New Size(72, 26)
            Me.cmdDefault.Text = "Default"
            Me.Controls.Add(Me.cmdDefault)

            Me.cmdOK = New Button
            Me.cmdOK.Location = New Point(84, 240)
            Me.cmdOK.Size = New Size(72, 26)
            Me.cmdOK.Text = "OK"
            Me.Controls.Add(Me.cmdOK)

            Me.cmdCancel = New Button
            Me.cmdCancel.DialogResult = DialogResult.Cancel
            Me.cmdCancel.Location = New Point(160, 240)
            Me.cmdCancel.Size = New Size(72, 26)
            Me.cmdCancel.Text = "Cancel"
            Me.Controls.Add(Me.cmdCancel)

            Me.AcceptButton = Me.cmdOK
            Me.CancelButton = Me.cmdCancel
            Me.BackColor = clrBack
            Me.ClientSize = New Size(240, 274)
            Me.Font = New Font("Tahoma", 9.0!, FontStyle.Regular)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Text = "Colours"

            Me.ResumeLayout(False)
        End Sub

#End Region

#Region " Procedures "

        ''' <summary>
        ''' Takes the colours from the file; a missing file, an unknown name or a value that is
        ''' not six hex digits is skipped.
        ''' </summary>
        Private Sub ReadColors()
            Dim strLine As String
            Dim saParts() As String
            Dim iRGB As Integer

            If Not File.Exists(strColorPath) Then Exit Sub

            For Each strLine In File.ReadAllLines(strColorPath, Encoding.UTF8)
                saParts = strLine.Split("="c)
                If saParts.Length <> 2 Then Continue For
                If Array.IndexOf(saNames, saParts(0).Trim) < 0 Then Continue For
                If Not Integer.TryParse(saParts(1).Trim, Globalization.NumberStyles.HexNumber, Nothing, iRGB) Then Continue For
                dicColors(saParts(0).Trim) = Color.FromArgb(255, Color.FromArgb(iRGB))
            Next
        End Sub

        ''' <summary>
        ''' Writes one line per known colour, e.g. "Menu=C8DCF0", UTF-8 without a byte order mark.
        ''' </summary>
        Private Sub WriteColors()
            Dim sbFile As New StringBuilder
            Dim strName As String

            For Each strName In saNames
                If dicColors.ContainsKey(strName) Then
                    With dicColors(strName)
                        sbFile.Append(strName & "=" & .R.ToString("X2") & .G.ToString("X2") & .B.ToString("X2") & ControlChars.CrLf)
                    End With
                End If
            Next
            File.WriteAllText(strColorPath, sbFile.ToString, New UTF8Encoding(False))
        End Sub

        ''' <summary>
        ''' Shows each colour in its swatch; a colour never set shows an empty swatch and
        ''' "(default)".
        ''' </summary>
        Private Sub ShowColors()
            Dim i As Integer

            For i = 0 To saNames.Length - 1
                If dicColors.ContainsKey(saNames(i)) Then
                    pnlSwatches(i).BackColor = dicColors(saNames(i))
                    cmdColors(i).Text = saTexts(i)
                Else
                    pnlSwatches(i).BackColor = Me.BackColor
                    cmdColors(i).Text = saTexts(i) & " (default)"
                End If
            Next
        End Sub

#End Region

#Region " Clicks "

        Private Sub cmdColor_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim i As Integer = CInt(CType(sender, Button).Tag)
            Dim dlgColor As New ColorDialog

            dlgColor.FullOpen = True
            If dicColors.ContainsKey(saNames(i)) Then dlgColor.Color = dicColors(saNames(i))
            If dlgColor.ShowDialog(Me) = DialogResult.OK Then
                dicColors(saNames(i)) = dlgColor.Color
                ShowColors()
            End If
            dlgColor.Dispose()
        End Sub

        Private Sub cmdDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDefault.Click
            dicColors.Clear()
            ShowColors()
        End Sub

        ''' <summary>
        ''' A file that cannot be written is reported and the dialog stays open.
        ''' </summary>
        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Try
                WriteColors()
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End Sub

#End Region

    End Class

End Namespace
