Imports System.Windows.Forms
Imports Resco.Controls.AdvancedList
Imports Microsoft.WindowsCE.Forms
Imports Resco.Controls
Imports System.ComponentModel

''' <summary>
''' Shows a list of help entries, each an icon and a text looked up in the help language file, with
''' an optional summary row after the first entry. The constructor keeps the keys, the image list
''' and the flags, fills the toolbar, copies only the captions of the caller's menu, and sets the
''' heading. Load connects the lock event, binds the images, builds the rows through GetHelp and
''' applies the colours. It then disables every copied menu item and, unless EnableButtons is set,
''' every toolbar button except Close. Any button that sets DialogResult, and the lock event, close
''' the modal form.
''' </summary>
Public Class frm_Help
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
    End Sub

#End Region
#Region " Member-Variable und Eigenschaften "

    Private strarrHelpTexts() As String
    ' Array mit Ressource-ID für den Hilfetext
    Private limgSmall As New ImageList
    ' ImageList mit allen Bildern
    Private bEnableButtons As Boolean = False
    ' Sollen die Buttons eingeschaltet werden, oder nicht
    Private bShowOverview As Boolean = False
    ' Zusammenfassung anzeigen
#End Region

#Region "Konstruktor "

    Friend Sub New(ByVal Texts() As String, ByRef Images As ImageList, ByRef Menu As Windows.Forms.Menu, _
                  ByVal Caption As String, ByVal ToolBarType As TBARTYPE, _
                   Optional ByVal EnableButtons As Boolean = False, Optional ByVal Overview As Boolean = False)
        ' Me.New must run first, because InitializeComponent creates tbarMain, the menu and
        ' lblHelpCaption, which the following steps use.
        Me.New()

        ' Array mit Ressource-ID für den Hilfetext
        Me.strarrHelpTexts = Texts
        ' ImageList
        Me.limgSmall = Images
        ' Buttons einschalten
        Me.bEnableButtons = EnableButtons
        ' Zusammenfassung anzeigen
        Me.bShowOverview = Overview

        Dim mnuNewMenuItem As MenuItem
        Dim insZ As Integer

        ' Toolbar füllen
        modMain.FillToolBar(Me.tbarMain, ToolBarType)

        '
        ' Menüleiste ins Captionleiste kopieren
        '
        ' Menü löschen
        Me.Menu.MenuItems.Clear()
        ' With no calling menu, the form's menu bar stays empty. Copied items get only the text,
        ' with no click handlers.
        If Not Menu Is Nothing Then
            ' Menüpunkte aus der Hauptmenüleiste kopieren
            For insZ = 0 To Menu.MenuItems.Count - 1
                ' Neues MenuItem anlegen
                mnuNewMenuItem = New MenuItem
                ' Text kopieren
                mnuNewMenuItem.Text = Menu.MenuItems.Item(insZ).Text
                ' Neues MenüItem ins Menu einfügen
                Me.Menu.MenuItems.Add(mnuNewMenuItem)
            Next
        End If

        ' Den Caption setzen
        Me.lblHelpCaption.Text = modMain.intLT.getMessage(Caption)

    End Sub

#End Region

#Region " Handles "

    ''' <summary>
    ''' Order matters: template 0 needs its image list before GetHelp adds rows, and the menu items
    ''' exist only once the constructor has copied them.
    ''' </summary>
    Private Sub frm_Help_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Cursor.Current = Cursors.WaitCursor

        ' Locked Handler
        If Not clsSafe Is Nothing Then AddHandler Locked, AddressOf LockScreen

        ' ImageList für die Helpeinträge setzen
        CType(Me.ladvHelp.Templates.Item(0).Item(0), ImageCell).ImageList = Me.limgSmall

        '
        ' Zu öffnende Seiten in Array laden
        '
        GetHelp(Me.strarrHelpTexts)

        ' Farben laden
        LoadColors()

        Dim insX As Integer
        Dim insZ As Integer

        ' Menüpunkte deaktivieren
        For insX = 0 To Me.Menu.MenuItems.Count - 1
            ' The items stay in place so the bar looks like the calling screen's, but none can be
            ' chosen.
            Me.Menu.MenuItems.Item(insX).Enabled = False
        Next

        '
        ' Toolbarbuttons enablen
        '
        If Not Me.bEnableButtons Then
            For insZ = 0 To Me.tbarMain.Buttons.Count - 1
                ' The help button is the Close button, as in tbarMain_ButtonClick. When
                ' EnableButtons is True, the buttons keep the state FillToolBar gave them.
                If Me.tbarMain.Buttons.Item(insZ).ImageIndex = TBARITEM.HELP Then
                    Me.tbarMain.Buttons.Item(insZ).Enabled = True
                    Me.tbarMain.Buttons.Item(insZ).Pushed = True
                Else
                    Me.tbarMain.Buttons.Item(insZ).Enabled = False
                End If
            Next
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Raised by the program's Locked event. Setting DialogResult closes the modal form, and any
    ''' exception it throws is ignored.
    ''' </summary>
    Private Sub LockScreen()

        Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
        End Try

    End Sub

    Private Sub LoadColors()

        ' Backcolor Userform
        Me.BackColor = wkBackColor
        ' Captioncolor
        Me.pnlCaption.BackColor = wkMenuColor
        ' Backcolor Listen, Hilfepanel
        Me.pnlHelp.BackColor = wkBackColor
        ' Backcolor der Zellen
        Me.ladvHelp.BackColor = wkTableColor
        ' Template 0 is the plain entry row and template 1 is the overview row. Both get the table
        ' colour so the rows match.
        Me.ladvHelp.Templates(0).BackColor = wkTableColor
        Me.ladvHelp.Templates(1).BackColor = wkTableColor

    End Sub

    ''' <summary>
    ''' Each key's message is split on "|". Part 0 goes to column 0, which feeds the image cell, and
    ''' part 1 to column 1, the text. For example, "3|Open safe" gives column 0 = "3" and column 1 =
    ''' "Open safe". If there is no "|", the Try leaves the text empty.
    ''' </summary>
    Private Sub GetHelp(ByVal strHelpTexts() As String)

        ' Counts the entries already added. The overview goes in when it reaches 1, just before
        ' the second entry, so a single key never shows it.
        Dim insListControl As Integer
        ' Datenquelle bestimmen
        Dim linText As int_pW_LanguageText = New int_pW_LanguageText("myCodes", int_pW_LanguageText.FileType.HELP, modMain.strLanguageDefault)

        '
        ' Helplliste initiieren
        '
        Me.ladvHelp.DataRows.Clear()

        '
        ' Helpzeilen ausfüllen
        '
        ' Jede Hilfezeile wird hier geladen
        insListControl = 0
        Dim lrow As Row
        Dim strTextArray() As String
        Dim strSingleHelpText As String
        Dim insZ As Integer
        For Each strSingleHelpText In strHelpTexts

            '
            ' Zusammenfassung
            '
            If Me.bShowOverview And insListControl = 1 Then

                '
                ' Bilder setzen
                '
                ' Safe
                CType(Me.ladvHelp.Templates.Item(1).Item(1), ImageCell).ImageList = Me.limgSmall
                ' Category
                CType(Me.ladvHelp.Templates.Item(1).Item(3), ImageCell).ImageList = Me.limgSmall
                ' Files
                CType(Me.ladvHelp.Templates.Item(1).Item(5), ImageCell).ImageList = Me.limgSmall
                ' Record
                CType(Me.ladvHelp.Templates.Item(1).Item(7), ImageCell).ImageList = Me.limgSmall
                ' Card
                CType(Me.ladvHelp.Templates.Item(1).Item(9), ImageCell).ImageList = Me.limgSmall
                ' File
                CType(Me.ladvHelp.Templates.Item(1).Item(11), ImageCell).ImageList = Me.limgSmall
                ' Notes
                CType(Me.ladvHelp.Templates.Item(1).Item(13), ImageCell).ImageList = Me.limgSmall


                ' HelpText attributieren
                strTextArray = linText.getMessage("Overview").Split(CChar("|"))
                ' Neue Zeile ins Advancedlist einfügen
                lrow = New Row(1, 1, 8)
                ' Part 0 of the "Overview" message is the heading. Parts 1 to 7 fill the counts
                ' next to the icons, in the order Safe, Category, Files, Record, Card, File,
                ' Notes.
                For insZ = 0 To strTextArray.Length - 1
                    lrow.Item(insZ) = strTextArray(insZ)
                Next
                ' Neue Zeile nach unten anfügen
                Me.ladvHelp.DataRows.Add(lrow)

            End If

            '
            ' Alles andere
            '
            ' Neue Zeile ins Advancedlist einfügen
            With Me.ladvHelp
                ' Uses template 0 with two data columns, one for the image and one for the text.
                lrow = New Row(0, 0, 2)
                ' HelpText attributieren
                strTextArray = linText.getMessage(strSingleHelpText).Split(CChar("|"))
                lrow.Item(0) = strTextArray(0)
                Try
                    lrow.Item(1) = strTextArray(1)
                Catch ex As Exception

                End Try
                ' Neue Zeile nach unten anfügen
                .DataRows.Add(lrow)
            End With

            ' Indexzähler erhöhen
            insListControl += 1
        Next

    End Sub

    ''' <summary>
    ''' The button is identified by its image index. Close (the help button) and OK return OK, and
    ''' Cancel returns Cancel so the caller can tell the two apart. Other buttons do nothing.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbarMain.ButtonClick

        Select Case e.Button.ImageIndex

            Case TBARITEM.HELP  ' Close
                Me.DialogResult = Windows.Forms.DialogResult.OK

            Case TBARITEM.CANCEL

                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            Case TBARITEM.OK

                Me.DialogResult = Windows.Forms.DialogResult.OK

        End Select

    End Sub

#End Region

    Private Sub frm_Help_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Runs on every way out, including a close caused by the lock event.
        SoundHint(SOUNDTYPE.MENUCLOSE)

    End Sub

End Class
