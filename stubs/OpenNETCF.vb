' Stand-in for the OpenNETCF Smart Device Framework (device extensions to the .NET Compact
' Framework): OpenNETCF.Windows.Forms (ButtonEx, ProgressBarEx, ListBoxEx, Clipboard,
' IMessageFilter, ApplicationEx), OpenNETCF.Drawing.ContentAlignment,
' OpenNETCF.Diagnostics.Process and OpenNETCF.Win32.Core. The controls are WinForms controls, the
' rest hands on to the desktop framework. Called members only.

Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace OpenNETCF.Drawing

    ''' <summary>
    ''' Where an image or a text sits in a control; the numbers are those of
    ''' System.Drawing.ContentAlignment (the forms also assign 16 and 32 directly).
    ''' </summary>
    Public Enum ContentAlignment
        MiddleLeft = 16
        MiddleCenter = 32
    End Enum

End Namespace

Namespace OpenNETCF.Windows.Forms

#Region "Controls"

    ''' <summary>
    ''' A button showing an image and a text, each placed by its own alignment.
    ''' </summary>
    Public Class ButtonEx
        Inherits System.Windows.Forms.Button

#Region "Vars"

        Private bsBorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D

#End Region

#Region "Properties"

        ''' <summary>
        ''' Where the image sits on the button.
        ''' </summary>
        Public Shadows Property ImageAlign() As OpenNETCF.Drawing.ContentAlignment
            Get
                Return CType(MyBase.ImageAlign, OpenNETCF.Drawing.ContentAlignment)
            End Get
            Set(ByVal Value As OpenNETCF.Drawing.ContentAlignment)
                MyBase.ImageAlign = CType(Value, System.Drawing.ContentAlignment)
            End Set
        End Property

        ''' <summary>
        ''' Where the text sits on the button.
        ''' </summary>
        Public Shadows Property TextAlign() As OpenNETCF.Drawing.ContentAlignment
            Get
                Return CType(MyBase.TextAlign, OpenNETCF.Drawing.ContentAlignment)
            End Get
            Set(ByVal Value As OpenNETCF.Drawing.ContentAlignment)
                MyBase.TextAlign = CType(Value, System.Drawing.ContentAlignment)
            End Set
        End Property

        ''' <summary>
        ''' The button's border: Fixed3D a raised button, FixedSingle a flat one with a line,
        ''' None a flat one without.
        ''' </summary>
        Public Property BorderStyle() As System.Windows.Forms.BorderStyle
            Get
                Return bsBorderStyle
            End Get
            Set(ByVal Value As System.Windows.Forms.BorderStyle)
                bsBorderStyle = Value
                Select Case Value
                    Case System.Windows.Forms.BorderStyle.Fixed3D
                        Me.FlatStyle = System.Windows.Forms.FlatStyle.Standard
                    Case System.Windows.Forms.BorderStyle.FixedSingle
                        Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                        Me.FlatAppearance.BorderSize = 1
                    Case Else
                        Me.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                        Me.FlatAppearance.BorderSize = 0
                End Select
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' How the bar's two colours run into each other.
    ''' </summary>
    Public Enum GradiantDrawMode
        eDrawHorizontal
    End Enum

    ''' <summary>
    ''' How the bar is filled.
    ''' </summary>
    Public Enum ProgressBarExStyle
        Block
    End Enum

    ''' <summary>
    ''' A progress bar drawn as a gradient from BarColor to BarGradientColor over the part
    ''' Value has reached between Minimum and Maximum.
    ''' </summary>
    Public Class ProgressBarEx
        Inherits System.Windows.Forms.Control

#Region "Vars"

        Private clrBar As Color = SystemColors.Highlight
        Private clrBarGradient As Color = Color.White
        Private clrBorder As Color = Color.Black
        Private bsBorderStyle As System.Windows.Forms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Private gdmDrawMode As GradiantDrawMode = GradiantDrawMode.eDrawHorizontal
        Private pbsStyle As ProgressBarExStyle = ProgressBarExStyle.Block
        Private iMinimum As Integer = 0
        Private iMaximum As Integer = 100
        Private iValue As Integer = 0
        Private iStep As Integer = 10
        Private boolShowValueText As Boolean = False
        Private boolShowPercentValueText As Boolean = False

#End Region

#Region "Methods"

        Public Sub New()
            MyBase.New()
            Me.SetStyle(System.Windows.Forms.ControlStyles.UserPaint Or _
                        System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
                        System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer Or _
                        System.Windows.Forms.ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim rectBar As Rectangle = Me.ClientRectangle
            Dim iWidth As Integer

            MyBase.OnPaint(e)
            If bsBorderStyle <> System.Windows.Forms.BorderStyle.None Then rectBar.Inflate(-1, -1)

            If iMaximum > iMinimum Then
                iWidth = CInt(CLng(rectBar.Width) * (iValue - iMinimum) \ (iMaximum - iMinimum))
            End If
            If iWidth > 0 AndAlso rectBar.Height > 0 Then
                ' The gradient spans the whole bar, so a growing bar shows more of it.
                Using lgbBar As New LinearGradientBrush(rectBar, clrBar, clrBarGradient, LinearGradientMode.Horizontal)
                    e.Graphics.FillRectangle(lgbBar, rectBar.X, rectBar.Y, iWidth, rectBar.Height)
                End Using
            End If

            Select Case bsBorderStyle
                Case System.Windows.Forms.BorderStyle.FixedSingle
                    Using penBorder As New Pen(clrBorder)
                        e.Graphics.DrawRectangle(penBorder, 0, 0, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
                    End Using
                Case System.Windows.Forms.BorderStyle.Fixed3D
                    System.Windows.Forms.ControlPaint.DrawBorder3D(e.Graphics, Me.ClientRectangle, System.Windows.Forms.Border3DStyle.Sunken)
            End Select
        End Sub

#End Region

#Region "Properties"

        Public Property BarColor() As Color
            Get
                Return clrBar
            End Get
            Set(ByVal Value As Color)
                clrBar = Value
                Me.Invalidate()
            End Set
        End Property

        Public Property BarGradientColor() As Color
            Get
                Return clrBarGradient
            End Get
            Set(ByVal Value As Color)
                clrBarGradient = Value
                Me.Invalidate()
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return clrBorder
            End Get
            Set(ByVal Value As Color)
                clrBorder = Value
                Me.Invalidate()
            End Set
        End Property

        Public Property BorderStyle() As System.Windows.Forms.BorderStyle
            Get
                Return bsBorderStyle
            End Get
            Set(ByVal Value As System.Windows.Forms.BorderStyle)
                bsBorderStyle = Value
                Me.Invalidate()
            End Set
        End Property

        Public Property GradiantDrawmode() As GradiantDrawMode
            Get
                Return gdmDrawMode
            End Get
            Set(ByVal Value As GradiantDrawMode)
                gdmDrawMode = Value
            End Set
        End Property

        Public Property ProgressBarExStyle() As ProgressBarExStyle
            Get
                Return pbsStyle
            End Get
            Set(ByVal Value As ProgressBarExStyle)
                pbsStyle = Value
            End Set
        End Property

        Public Property Minimum() As Integer
            Get
                Return iMinimum
            End Get
            Set(ByVal Value As Integer)
                iMinimum = Value
                If iMaximum < iMinimum Then iMaximum = iMinimum
                Me.Value = iValue
            End Set
        End Property

        Public Property Maximum() As Integer
            Get
                Return iMaximum
            End Get
            Set(ByVal Value As Integer)
                iMaximum = Value
                If iMinimum > iMaximum Then iMinimum = iMaximum
                Me.Value = iValue
            End Set
        End Property

        ''' <summary>
        ''' The progress; kept between Minimum and Maximum.
        ''' </summary>
        Public Property Value() As Integer
            Get
                Return iValue
            End Get
            Set(ByVal Value As Integer)
                iValue = Math.Max(iMinimum, Math.Min(iMaximum, Value))
                Me.Invalidate()
            End Set
        End Property

        Public Property [Step]() As Integer
            Get
                Return iStep
            End Get
            Set(ByVal Value As Integer)
                iStep = Value
            End Set
        End Property

        Public Property ShowValueText() As Boolean
            Get
                Return boolShowValueText
            End Get
            Set(ByVal Value As Boolean)
                boolShowValueText = Value
            End Set
        End Property

        Public Property ShowPercentValueText() As Boolean
            Get
                Return boolShowPercentValueText
            End Get
            Set(ByVal Value As Boolean)
                boolShowPercentValueText = Value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' An entry of a ListBoxEx: a text with the index of its image in the list's ImageList
    ''' (-1: none).
    ''' </summary>
    Public Class ListItem

#Region "Vars"

        Private strText As String
        Private iImageIndex As Integer

#End Region

#Region "Methods"

        Public Sub New(ByVal Text As String, ByVal ImageIndex As Integer)
            strText = Text
            iImageIndex = ImageIndex
        End Sub

        Public Overrides Function ToString() As String
            Return strText
        End Function

#End Region

#Region "Properties"

        Public ReadOnly Property Text() As String
            Get
                Return strText
            End Get
        End Property

        Public ReadOnly Property ImageIndex() As Integer
            Get
                Return iImageIndex
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' The entries of a ListBoxEx, in list order.
    ''' </summary>
    Public Class ListItemCollection

#Region "Vars"

        Private lbxOwner As ListBoxEx

#End Region

#Region "Methods"

        Friend Sub New(ByVal lbxOwner As ListBoxEx)
            Me.lbxOwner = lbxOwner
        End Sub

        ''' <summary>
        ''' Adds an entry with a text and no image; returns its index.
        ''' </summary>
        Public Function Add(ByVal Text As String) As Integer
            Return Add(New ListItem(Text, -1))
        End Function

        ''' <summary>
        ''' Adds an entry; returns its index.
        ''' </summary>
        Public Function Add(ByVal Item As ListItem) As Integer
            Return lbxOwner.BaseItems.Add(Item)
        End Function

#End Region

#Region "Properties"

        Public ReadOnly Property Count() As Integer
            Get
                Return lbxOwner.BaseItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As ListItem
            Get
                Return CType(lbxOwner.BaseItems(Index), ListItem)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' A list showing each entry's image from ImageList before its text. A click selects the
    ''' entry under the pointer and then raises Click.
    ''' </summary>
    Public Class ListBoxEx
        Inherits System.Windows.Forms.ListBox

#Region "Vars"

        Private licItems As ListItemCollection
        Private imlImages As System.Windows.Forms.ImageList
        Private clrEvenItem As Color = SystemColors.Window
        Private clrLine As Color = SystemColors.ControlText
        Private boolShowLines As Boolean = False
        Private boolShowScrollbar As Boolean = True
        Private boolWrapText As Boolean = False

#End Region

#Region "Methods"

        Public Sub New()
            MyBase.New()
            licItems = New ListItemCollection(Me)
            Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        End Sub

        ''' <summary>
        ''' Scrolls the list so that the entry at Index is shown.
        ''' </summary>
        Public Sub EnsureVisible(ByVal Index As Integer)
            Dim iRows As Integer

            If Index < 0 OrElse Index >= MyBase.Items.Count Then Exit Sub
            iRows = Math.Max(1, Me.ClientSize.Height \ Math.Max(1, Me.ItemHeight))
            If Index < Me.TopIndex Then
                Me.TopIndex = Index
            ElseIf Index >= Me.TopIndex + iRows Then
                Me.TopIndex = Index - iRows + 1
            End If
        End Sub

        ''' <summary>
        ''' Draws one entry: background (selection, every second entry in EvenItemColor), image,
        ''' text and, with ShowLines, a line below it.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            Dim liItem As ListItem
            Dim clrBack, clrText As Color
            Dim iTextLeft As Integer = e.Bounds.X + 2
            Dim imgItem As Image
            Dim sfText As New StringFormat

            If e.Index < 0 OrElse e.Index >= MyBase.Items.Count Then Exit Sub
            liItem = TryCast(MyBase.Items(e.Index), ListItem)
            If liItem Is Nothing Then liItem = New ListItem(MyBase.Items(e.Index).ToString, -1)

            If (e.State And System.Windows.Forms.DrawItemState.Selected) = System.Windows.Forms.DrawItemState.Selected Then
                clrBack = SystemColors.Highlight
                clrText = SystemColors.HighlightText
            ElseIf e.Index Mod 2 = 1 Then
                clrBack = clrEvenItem
                clrText = Me.ForeColor
            Else
                clrBack = Me.BackColor
                clrText = Me.ForeColor
            End If
            Using sbBack As New SolidBrush(clrBack)
                e.Graphics.FillRectangle(sbBack, e.Bounds)
            End Using

            If Not imlImages Is Nothing AndAlso liItem.ImageIndex >= 0 AndAlso liItem.ImageIndex < imlImages.Images.Count Then
                imgItem = imlImages.Images(liItem.ImageIndex)
                e.Graphics.DrawImage(imgItem, e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - imgItem.Height) \ 2, imgItem.Width, imgItem.Height)
                iTextLeft += imgItem.Width + 4
            End If

            sfText.LineAlignment = StringAlignment.Center
            If Not boolWrapText Then sfText.FormatFlags = StringFormatFlags.NoWrap
            sfText.Trimming = StringTrimming.EllipsisCharacter
            Using sbText As New SolidBrush(clrText)
                e.Graphics.DrawString(liItem.Text, Me.Font, sbText, _
                    New RectangleF(iTextLeft, e.Bounds.Y, Math.Max(0, e.Bounds.Right - iTextLeft), e.Bounds.Height), sfText)
            End Using
            sfText.Dispose()

            If boolShowLines Then
                Using penLine As New Pen(clrLine)
                    e.Graphics.DrawLine(penLine, e.Bounds.X, e.Bounds.Bottom - 1, e.Bounds.Right, e.Bounds.Bottom - 1)
                End Using
            End If
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' The entries of the list.
        ''' </summary>
        Public Shadows ReadOnly Property Items() As ListItemCollection
            Get
                Return licItems
            End Get
        End Property

        Friend ReadOnly Property BaseItems() As System.Windows.Forms.ListBox.ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        ''' <summary>
        ''' The images the entries' ImageIndex refers to.
        ''' </summary>
        Public Property ImageList() As System.Windows.Forms.ImageList
            Get
                Return imlImages
            End Get
            Set(ByVal Value As System.Windows.Forms.ImageList)
                imlImages = Value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The background of every second entry (index 1, 3, 5 ...).
        ''' </summary>
        Public Property EvenItemColor() As Color
            Get
                Return clrEvenItem
            End Get
            Set(ByVal Value As Color)
                clrEvenItem = Value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The colour of the lines between the entries (ShowLines).
        ''' </summary>
        Public Property LineColor() As Color
            Get
                Return clrLine
            End Get
            Set(ByVal Value As Color)
                clrLine = Value
                Me.Invalidate()
            End Set
        End Property

        Public Property ShowLines() As Boolean
            Get
                Return boolShowLines
            End Get
            Set(ByVal Value As Boolean)
                boolShowLines = Value
                Me.Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Whether a scroll bar may be shown; the list shows one when its entries do not fit.
        ''' </summary>
        Public Property ShowScrollbar() As Boolean
            Get
                Return boolShowScrollbar
            End Get
            Set(ByVal Value As Boolean)
                boolShowScrollbar = Value
            End Set
        End Property

        ''' <summary>
        ''' Whether a long text wraps within its entry instead of being cut.
        ''' </summary>
        Public Property WrapText() As Boolean
            Get
                Return boolWrapText
            End Get
            Set(ByVal Value As Boolean)
                boolWrapText = Value
                Me.Invalidate()
            End Set
        End Property

#End Region

    End Class

#End Region

#Region "Clipboard"

    ''' <summary>
    ''' Text on the clipboard, handed on to the WinForms clipboard.
    ''' </summary>
    Public NotInheritable Class Clipboard

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Puts a text on the clipboard; an empty text clears it.
        ''' </summary>
        Public Shared Sub SetClipboardText(ByVal Text As String)
            If String.IsNullOrEmpty(Text) Then
                System.Windows.Forms.Clipboard.Clear()
            Else
                System.Windows.Forms.Clipboard.SetText(Text)
            End If
        End Sub

        ''' <summary>
        ''' The text on the clipboard; empty if it holds none.
        ''' </summary>
        Public Shared Function GetClipboardText() As String
            If System.Windows.Forms.Clipboard.ContainsText() Then
                Return System.Windows.Forms.Clipboard.GetText()
            Else
                Return ""
            End If
        End Function

    End Class

#End Region

#Region "Message filter"

    ''' <summary>
    ''' Sees each window message before it is dispatched; True swallows it.
    ''' </summary>
    Public Interface IMessageFilter
        Function PreFilterMessage(ByRef m As Microsoft.WindowsCE.Forms.Message) As Boolean
    End Interface

    ''' <summary>
    ''' Application-wide services; here the message filters.
    ''' </summary>
    Public NotInheritable Class ApplicationEx

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Routes every message of the program's message loop (keys, mouse ...) through
        ''' msgFilter, by way of the WinForms message filters.
        ''' </summary>
        Public Shared Sub AddMessageFilter(ByVal msgFilter As IMessageFilter)
            System.Windows.Forms.Application.AddMessageFilter(New MessageFilterBridge(msgFilter))
        End Sub

        ''' <summary>
        ''' Hands a WinForms message on to a device message filter.
        ''' </summary>
        Private Class MessageFilterBridge
            Implements System.Windows.Forms.IMessageFilter

            Private msgFilter As IMessageFilter

            Public Sub New(ByVal msgFilter As IMessageFilter)
                Me.msgFilter = msgFilter
            End Sub

            Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
                Dim msgDevice As New Microsoft.WindowsCE.Forms.Message(m.Msg)
                Return msgFilter.PreFilterMessage(msgDevice)
            End Function

        End Class

    End Class

#End Region

End Namespace

Namespace OpenNETCF.Diagnostics

    ''' <summary>
    ''' Starting programs and opening documents, handed on to System.Diagnostics.Process.
    ''' </summary>
    Public NotInheritable Class Process

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Opens a document (FileName, no Arguments) with its program, or an address given to the
        ''' device's browser (iexplore.exe) in the desktop's default browser; both are handed to the
        ''' desktop's xdg-open, which Mono's shell execute finds but does not run. The device's paths
        ''' use backslashes.
        ''' </summary>
        Public Shared Function Start(ByVal FileName As String, ByVal Arguments As String) As System.Diagnostics.Process
            Dim strTarget As String = FileName.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
            If FileName.ToLower = "iexplore.exe" Then strTarget = Arguments
            Dim psiOpen As New System.Diagnostics.ProcessStartInfo("xdg-open", """" & strTarget.Replace("""", "\""") & """")
            psiOpen.UseShellExecute = False
            Return System.Diagnostics.Process.Start(psiOpen)
        End Function

    End Class

End Namespace

Namespace OpenNETCF.Win32

    ''' <summary>
    ''' The memory figures of the machine.
    ''' </summary>
    Public Class MemoryStatus

        Private lngAvailablePhysical As Long

        Friend Sub New(ByVal lngAvailablePhysical As Long)
            Me.lngAvailablePhysical = lngAvailablePhysical
        End Sub

        ''' <summary>
        ''' Free physical memory in bytes.
        ''' </summary>
        Public ReadOnly Property AvailablePhysical() As Long
            Get
                Return lngAvailablePhysical
            End Get
        End Property

    End Class

    ''' <summary>
    ''' System calls.
    ''' </summary>
    Public NotInheritable Class Core

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The machine's current memory figures.
        ''' </summary>
        Public Shared Function GlobalMemoryStatus() As MemoryStatus
            Return New MemoryStatus(CLng(New Microsoft.VisualBasic.Devices.ComputerInfo().AvailablePhysicalMemory))
        End Function

    End Class

End Namespace

' Namespaces the forms import without using anything from them.
Namespace OpenNETCF.WindowsCE.Forms
End Namespace

Namespace OpenNETCF.ComponentModel
End Namespace

Namespace OpenNETCF.Threading
End Namespace

Namespace OpenNETCF.ToolHelp
End Namespace
