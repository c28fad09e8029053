' Stands in for Resco's DetailView control (namespace Resco.Controls, a .NET Compact Framework
' library that can't be had here): DetailView, Item, ItemTextBox, ItemComboBox, ItemLink,
' ItemCheckBox, ItemCollection, ItemEventArgs and the enums ItemBorder, RescoItemStyle,
' RescoComboBoxStyle. Only the members the program calls, built on Windows Forms: each item is a
' row made of a Label and a standard editor control inside a scrolling Panel.

Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace Resco.Controls

#Region "Enums"

    ''' <summary>Frame of an item's editor. None and NoBorder draw no frame.</summary>
    Public Enum ItemBorder
        None = 0
        NoBorder = 1
        Rounded = 2
    End Enum

    ''' <summary>Look of an item; accepted, only Button changes the drawing (of links).</summary>
    Public Enum RescoItemStyle
        Custom = 0
        Line = 1
        Button = 2
        Placeholder = 3
    End Enum

    ''' <summary>Both styles give a list the user picks from without typing.</summary>
    Public Enum RescoComboBoxStyle
        DropDownList = 0
        List = 1
    End Enum

#End Region

#Region "ItemEventArgs"

    ''' <summary>The item an ItemChanged/ItemClick/ItemGotFocus/ItemLostFocus event is about.</summary>
    Public Class ItemEventArgs
        Inherits EventArgs

        Private itmItem As Resco.Controls.Item

        Public Sub New(ByVal itmSource As Resco.Controls.Item)
            itmItem = itmSource
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return itmItem.Name
            End Get
        End Property

        Public ReadOnly Property Item() As Resco.Controls.Item
            Get
                Return itmItem
            End Get
        End Property
    End Class

#End Region

#Region "ItemCollection"

    ''' <summary>The items of a DetailView, top to bottom; reached by index or by Name.</summary>
    Public Class ItemCollection
        Private lstItems As New List(Of Item)
        Private dtvOwner As DetailView

        Friend Sub New(ByVal dtvView As DetailView)
            dtvOwner = dtvView
        End Sub

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As Item
            Get
                Return lstItems(iIndex)
            End Get
        End Property

        ''' <summary>The first item with this Name, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal strName As String) As Item
            Get
                For Each itmX As Item In lstItems
                    If itmX.Name = strName Then Return itmX
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return lstItems.Count
            End Get
        End Property

        Public Sub Add(ByVal itmNew As Item)
            lstItems.Add(itmNew)
            dtvOwner.AttachItem(itmNew)
        End Sub

        Public Sub RemoveAt(ByVal iIndex As Integer)
            Dim itmOld As Item = lstItems(iIndex)
            lstItems.RemoveAt(iIndex)
            dtvOwner.DetachItem(itmOld)
        End Sub

        Friend ReadOnly Property List() As List(Of Item)
            Get
                Return lstItems
            End Get
        End Property
    End Class

#End Region

#Region "DetailView"

    ''' <summary>
    ''' Shows its items as rows top to bottom and scrolls when they don't fit. A row is the label
    ''' (LabelWidth wide) left of the editor, or, with LabelHeight > 0, the label above an editor
    ''' that spans the width. Hidden items take no room.
    ''' </summary>
    Public Class DetailView
        Inherits System.Windows.Forms.Panel

        Public Event ItemChanged(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemClick(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemGotFocus(ByVal sender As Object, ByVal e As ItemEventArgs)
        Public Event ItemLostFocus(ByVal sender As Object, ByVal e As ItemEventArgs)

        Private colItems As ItemCollection
        Private itmSelected As Item
        Private iLabelWidth As Integer = 80
        Private iSeparatorWidth As Integer = 2

        Public Sub New()
            colItems = New ItemCollection(Me)
            Me.AutoScroll = True
        End Sub

#Region "Properties"

        Public ReadOnly Property Items() As ItemCollection
            Get
                Return colItems
            End Get
        End Property

        Public Property LabelWidth() As Integer
            Get
                Return iLabelWidth
            End Get
            Set(ByVal value As Integer)
                iLabelWidth = value
                LayoutItems()
            End Set
        End Property

        ''' <summary>Gap between label and editor.</summary>
        Public Property SeparatorWidth() As Integer
            Get
                Return iSeparatorWidth
            End Get
            Set(ByVal value As Integer)
                iSeparatorWidth = value
                LayoutItems()
            End Set
        End Property

        ''' <summary>Accepted; the scroll bar has the system's width.</summary>
        Public Property ScrollbarWidth As Integer = 13

        ''' <summary>The item whose editor has (or last had) the focus; setting it focuses it.</summary>
        Public Property SelectedItem() As Item
            Get
                Return itmSelected
            End Get
            Set(ByVal value As Item)
                If value Is Nothing Then
                    itmSelected = Nothing
                Else
                    value.SetFocus()
                End If
            End Set
        End Property

#End Region

#Region "Items"

        Friend Sub AttachItem(ByVal itmNew As Item)
            itmNew.dtvOwner = Me
            Me.Controls.Add(itmNew.lblLabel)
            If Not itmNew.ctlEditor Is Nothing Then
                Me.Controls.Add(itmNew.ctlEditor)
                itmNew.ctlEditor.ContextMenu = Me.ContextMenu
            End If
            LayoutItems()
        End Sub

        Friend Sub DetachItem(ByVal itmOld As Item)
            If itmOld Is itmSelected Then itmSelected = Nothing
            Me.Controls.Remove(itmOld.lblLabel)
            If Not itmOld.ctlEditor Is Nothing Then Me.Controls.Remove(itmOld.ctlEditor)
            itmOld.dtvOwner = Nothing
            LayoutItems()
        End Sub

        ''' <summary>Places every row; runs whenever items, sizes or visibility change.</summary>
        Friend Sub LayoutItems()
            ' The Panel's constructor may resize before the collection exists.
            If colItems Is Nothing Then Return
            Dim iY As Integer = Me.AutoScrollPosition.Y
            Dim iTotal As Integer = 0
            Dim iWidth As Integer = Me.Width

            For Each itmX As Item In colItems.List
                If itmX.Visible Then iTotal += itmX.LabelHeight + itmX.RowHeight
            Next
            ' Leave room for the vertical scroll bar so no horizontal one appears.
            If iTotal > Me.Height Then iWidth -= System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
            If iWidth < 0 Then iWidth = 0

            For Each itmX As Item In colItems.List
                Dim lblX As System.Windows.Forms.Label = itmX.lblLabel
                Dim ctlX As System.Windows.Forms.Control = itmX.ctlEditor
                Dim iRow As Integer = itmX.RowHeight

                If Not itmX.Visible Then
                    lblX.Visible = False
                    If Not ctlX Is Nothing Then ctlX.Visible = False
                    Continue For
                End If

                If itmX.LabelHeight > 0 Then
                    lblX.SetBounds(0, iY, iWidth, itmX.LabelHeight)
                    lblX.Visible = True
                    iY += itmX.LabelHeight
                    If Not ctlX Is Nothing Then ctlX.SetBounds(0, iY, iWidth, iRow)
                ElseIf Not ctlX Is Nothing Then
                    ctlX.SetBounds(iLabelWidth + iSeparatorWidth, iY, Math.Max(0, iWidth - iLabelWidth - iSeparatorWidth), iRow)
                End If
                If Not ctlX Is Nothing AndAlso iRow > 0 Then
                    ' A single-line editor may insist on its own height: the row follows it.
                    iRow = Math.Max(iRow, ctlX.Height)
                    ctlX.Visible = True
                ElseIf Not ctlX Is Nothing Then
                    ctlX.Visible = False
                End If
                If itmX.LabelHeight <= 0 Then
                    lblX.SetBounds(0, iY, iLabelWidth, iRow)
                    lblX.Visible = (iLabelWidth > 0 AndAlso iRow > 0)
                End If
                iY += iRow
            Next
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            LayoutItems()
        End Sub

        ''' <summary>The view's context menu shows on the editors too.</summary>
        Protected Overrides Sub OnContextMenuChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuChanged(e)
            For Each itmX As Item In colItems.List
                If Not itmX.ctlEditor Is Nothing Then itmX.ctlEditor.ContextMenu = Me.ContextMenu
            Next
        End Sub

#End Region

#Region "Events from the items"

        Friend Sub OnItemChanged(ByVal itmX As Item)
            RaiseEvent ItemChanged(Me, New ItemEventArgs(itmX))
        End Sub

        Friend Sub OnItemClick(ByVal itmX As Item)
            RaiseEvent ItemClick(Me, New ItemEventArgs(itmX))
        End Sub

        Friend Sub OnItemSelected(ByVal itmX As Item)
            itmSelected = itmX
        End Sub

        Friend Sub OnItemGotFocus(ByVal itmX As Item)
            itmSelected = itmX
            Me.ScrollControlIntoView(itmX.ctlEditor)
            RaiseEvent ItemGotFocus(Me, New ItemEventArgs(itmX))
        End Sub

        Friend Sub OnItemLostFocus(ByVal itmX As Item)
            RaiseEvent ItemLostFocus(Me, New ItemEventArgs(itmX))
        End Sub

        ''' <summary>Keys typed in an editor reach the view's KeyDown first.</summary>
        Friend Sub OnEditorKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            Me.OnKeyDown(e)
        End Sub

        Friend Sub OnPartClick()
            Me.OnClick(EventArgs.Empty)
        End Sub

#End Region

    End Class

#End Region

#Region "Item"

    ''' <summary>
    ''' A row of a DetailView. The plain Item has no editor: a spacer (Height) or, with
    ''' LabelHeight, a text line across the view.
    ''' </summary>
    Public Class Item
        Friend dtvOwner As DetailView
        Friend lblLabel As System.Windows.Forms.Label
        Friend ctlEditor As System.Windows.Forms.Control

        Private strText As String = ""
        Private iHeight As Integer = 16
        Private iLabelHeight As Integer = 0
        Private eBorder As ItemBorder = ItemBorder.Rounded
        Private eStyle As RescoItemStyle = RescoItemStyle.Custom
        Private boolVisible As Boolean = True
        Private boolEnabled As Boolean = True
        Private colTextFore As Color = Color.Empty
        Private colTextBack As Color = Color.Empty
        Private eLabelAlign As HorizontalAlignment = HorizontalAlignment.Left
        Private eTextAlign As HorizontalAlignment = HorizontalAlignment.Left

        Public Sub New()
            lblLabel = New System.Windows.Forms.Label
            lblLabel.AutoSize = False
            lblLabel.UseMnemonic = False
            lblLabel.Visible = False
            AddHandler lblLabel.Click, AddressOf Part_Click
            ctlEditor = CreateEditor()
            If Not ctlEditor Is Nothing Then
                ctlEditor.Visible = False
                AddHandler ctlEditor.Enter, AddressOf Editor_Enter
                AddHandler ctlEditor.Leave, AddressOf Editor_Leave
                AddHandler ctlEditor.KeyDown, AddressOf Editor_KeyDown
                AddHandler ctlEditor.Click, AddressOf Part_Click
            End If
            ApplyLabelAlign()
            ApplyLook()
        End Sub

        ''' <summary>The editor control of the item type, Nothing for a plain item.</summary>
        Protected Friend Overridable Function CreateEditor() As System.Windows.Forms.Control
            Return Nothing
        End Function

        ''' <summary>Height of the editor row in pixels (at least what the editor needs).</summary>
        Friend Overridable ReadOnly Property RowHeight() As Integer
            Get
                Return iHeight
            End Get
        End Property

#Region "Properties"

        Public Property Name As String = ""

        Public Overridable Property Text() As String
            Get
                Return strText
            End Get
            Set(ByVal value As String)
                strText = If(value, "")
            End Set
        End Property

        Public Property Label() As String
            Get
                Return lblLabel.Text
            End Get
            Set(ByVal value As String)
                lblLabel.Text = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return iHeight
            End Get
            Set(ByVal value As Integer)
                iHeight = value
                Relayout()
            End Set
        End Property

        ''' <summary>With a value above 0 the label sits above the editor, this high.</summary>
        Public Property LabelHeight() As Integer
            Get
                Return iLabelHeight
            End Get
            Set(ByVal value As Integer)
                iLabelHeight = value
                ApplyLabelAlign()
                Relayout()
            End Set
        End Property

        Public Property ItemBorder() As ItemBorder
            Get
                Return eBorder
            End Get
            Set(ByVal value As ItemBorder)
                eBorder = value
                ApplyLook()
            End Set
        End Property

        Public Property Style() As RescoItemStyle
            Get
                Return eStyle
            End Get
            Set(ByVal value As RescoItemStyle)
                eStyle = value
                ApplyLook()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return boolVisible
            End Get
            Set(ByVal value As Boolean)
                boolVisible = value
                Relayout()
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return boolEnabled
            End Get
            Set(ByVal value As Boolean)
                boolEnabled = value
                If Not ctlEditor Is Nothing Then ctlEditor.Enabled = value
            End Set
        End Property

        Public Property Tag As Object

        Public Property TextForeColor() As Color
            Get
                Return colTextFore
            End Get
            Set(ByVal value As Color)
                colTextFore = value
                ApplyLook()
            End Set
        End Property

        Public Property TextBackColor() As Color
            Get
                Return colTextBack
            End Get
            Set(ByVal value As Color)
                colTextBack = value
                ApplyLook()
            End Set
        End Property

        Public Property LabelAlignment() As HorizontalAlignment
            Get
                Return eLabelAlign
            End Get
            Set(ByVal value As HorizontalAlignment)
                eLabelAlign = value
                ApplyLabelAlign()
            End Set
        End Property

        Public Property TextAlign() As HorizontalAlignment
            Get
                Return eTextAlign
            End Get
            Set(ByVal value As HorizontalAlignment)
                eTextAlign = value
                ApplyLook()
            End Set
        End Property

        Public Property LabelFont() As Font
            Get
                Return lblLabel.Font
            End Get
            Set(ByVal value As Font)
                lblLabel.Font = value
            End Set
        End Property

        Public Property TextFont() As Font
            Get
                If ctlEditor Is Nothing Then Return lblLabel.Font
                Return ctlEditor.Font
            End Get
            Set(ByVal value As Font)
                If Not ctlEditor Is Nothing Then ctlEditor.Font = value
                Relayout()
            End Set
        End Property

#End Region

#Region "Methods and helpers"

        ''' <summary>Gives the editor the focus (also before the form is shown).</summary>
        Public Sub SetFocus()
            If ctlEditor Is Nothing Then Return
            If Not dtvOwner Is Nothing Then dtvOwner.OnItemSelected(Me)
            If Not ctlEditor.Focus() Then ctlEditor.Select()
        End Sub

        Protected Sub Relayout()
            If Not dtvOwner Is Nothing Then dtvOwner.LayoutItems()
        End Sub

        ''' <summary>Tells the owner view that the value changed (raises ItemChanged).</summary>
        Protected Sub NotifyChanged()
            If Not dtvOwner Is Nothing Then dtvOwner.OnItemChanged(Me)
        End Sub

        ''' <summary>Raises ItemClick on the owner view.</summary>
        Protected Sub NotifyClick()
            If Not dtvOwner Is Nothing Then dtvOwner.OnItemClick(Me)
        End Sub

        ''' <summary>Colours, frame and alignment of the editor; each editor type applies its own.</summary>
        Protected Overridable Sub ApplyLook()
            If ctlEditor Is Nothing Then Return
            If Not colTextFore.IsEmpty Then ctlEditor.ForeColor = colTextFore
            If Not colTextBack.IsEmpty Then ctlEditor.BackColor = colTextBack
        End Sub

        ''' <summary>True when the editor is drawn with a frame.</summary>
        Protected ReadOnly Property HasBorder() As Boolean
            Get
                Return eBorder <> ItemBorder.None AndAlso eBorder <> ItemBorder.NoBorder
            End Get
        End Property

        ''' <summary>Label and link text alignment: a label above the editor starts at the top.</summary>
        Protected Shared Function ToContentAlignment(ByVal eAlign As HorizontalAlignment, ByVal boolTop As Boolean) As ContentAlignment
            Select Case eAlign
                Case HorizontalAlignment.Center
                    Return If(boolTop, ContentAlignment.TopCenter, ContentAlignment.MiddleCenter)
                Case HorizontalAlignment.Right
                    Return If(boolTop, ContentAlignment.TopRight, ContentAlignment.MiddleRight)
                Case Else
                    Return If(boolTop, ContentAlignment.TopLeft, ContentAlignment.MiddleLeft)
            End Select
        End Function

        Private Sub ApplyLabelAlign()
            lblLabel.TextAlign = ToContentAlignment(eLabelAlign, iLabelHeight > 0)
        End Sub

        Private Sub Editor_Enter(ByVal sender As Object, ByVal e As EventArgs)
            If Not dtvOwner Is Nothing Then dtvOwner.OnItemGotFocus(Me)
        End Sub

        Private Sub Editor_Leave(ByVal sender As Object, ByVal e As EventArgs)
            If Not dtvOwner Is Nothing Then dtvOwner.OnItemLostFocus(Me)
        End Sub

        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            If dtvOwner Is Nothing Then Return
            dtvOwner.OnEditorKeyDown(e)
            ' A key the view handled does not reach the editor.
            If e.Handled Then e.SuppressKeyPress = True
        End Sub

        Private Sub Part_Click(ByVal sender As Object, ByVal e As EventArgs)
            If Not dtvOwner Is Nothing Then dtvOwner.OnPartClick()
        End Sub

#End Region

    End Class

#End Region

#Region "ItemTextBox"

    ''' <summary>An item with a text box.</summary>
    Public Class ItemTextBox
        Inherits Item

        Private WithEvents txtEdit As System.Windows.Forms.TextBox

        Protected Friend Overrides Function CreateEditor() As System.Windows.Forms.Control
            txtEdit = New System.Windows.Forms.TextBox
            txtEdit.AutoSize = False
            txtEdit.BorderStyle = BorderStyle.FixedSingle
            Return txtEdit
        End Function

        Friend Overrides ReadOnly Property RowHeight() As Integer
            Get
                If Me.Height <= 0 Then Return 0
                If txtEdit.Multiline Then Return Me.Height
                Return Math.Max(Me.Height, txtEdit.PreferredHeight)
            End Get
        End Property

        ''' <summary>Setting the text keeps the caret where it was relative to the end.</summary>
        Public Overrides Property Text() As String
            Get
                Return txtEdit.Text
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                If value = txtEdit.Text Then Return
                Dim iOldLength As Integer = txtEdit.TextLength
                Dim iCaret As Integer = txtEdit.SelectionStart
                txtEdit.Text = value
                txtEdit.SelectionStart = Math.Max(0, Math.Min(value.Length, iCaret + value.Length - iOldLength))
            End Set
        End Property

        Public Property MaxLength() As Integer
            Get
                Return txtEdit.MaxLength
            End Get
            Set(ByVal value As Integer)
                txtEdit.MaxLength = value
            End Set
        End Property

        Public Property MultiLine() As Boolean
            Get
                Return txtEdit.Multiline
            End Get
            Set(ByVal value As Boolean)
                txtEdit.Multiline = value
            End Set
        End Property

        Public Property WordWrap() As Boolean
            Get
                Return txtEdit.WordWrap
            End Get
            Set(ByVal value As Boolean)
                txtEdit.WordWrap = value
            End Set
        End Property

        Public Property ScrollBars() As ScrollBars
            Get
                Return txtEdit.ScrollBars
            End Get
            Set(ByVal value As ScrollBars)
                txtEdit.ScrollBars = value
            End Set
        End Property

        Public Property PasswordChar() As Char
            Get
                Return txtEdit.PasswordChar
            End Get
            Set(ByVal value As Char)
                txtEdit.PasswordChar = value
            End Set
        End Property

        Public Property SelectionStart() As Integer
            Get
                Return txtEdit.SelectionStart
            End Get
            Set(ByVal value As Integer)
                txtEdit.SelectionStart = value
            End Set
        End Property

        Public Property SelectionLength() As Integer
            Get
                Return txtEdit.SelectionLength
            End Get
            Set(ByVal value As Integer)
                txtEdit.SelectionLength = value
            End Set
        End Property

        Public Property SelectedText() As String
            Get
                Return txtEdit.SelectedText
            End Get
            Set(ByVal value As String)
                txtEdit.SelectedText = value
            End Set
        End Property

        Protected Overrides Sub ApplyLook()
            MyBase.ApplyLook()
            txtEdit.BorderStyle = If(HasBorder, BorderStyle.FixedSingle, BorderStyle.None)
            txtEdit.TextAlign = Me.TextAlign
        End Sub

        Private Sub txtEdit_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtEdit.TextChanged
            NotifyChanged()
        End Sub
    End Class

#End Region

#Region "ItemComboBox"

    ''' <summary>An item with a list to pick from.</summary>
    Public Class ItemComboBox
        Inherits Item

        Private WithEvents cbxEdit As System.Windows.Forms.ComboBox

        Protected Friend Overrides Function CreateEditor() As System.Windows.Forms.Control
            cbxEdit = New System.Windows.Forms.ComboBox
            cbxEdit.DropDownStyle = ComboBoxStyle.DropDownList
            Return cbxEdit
        End Function

        Friend Overrides ReadOnly Property RowHeight() As Integer
            Get
                If Me.Height <= 0 Then Return 0
                Return Math.Max(Me.Height, cbxEdit.Height)
            End Get
        End Property

        ''' <summary>Both styles are a pick list (no typing).</summary>
        Public Property DropDownStyle As RescoComboBoxStyle = RescoComboBoxStyle.DropDownList

        ''' <summary>The selected entry's text; setting it selects the entry with that text.</summary>
        Public Overrides Property Text() As String
            Get
                If cbxEdit.SelectedIndex < 0 Then Return ""
                Return cbxEdit.Items(cbxEdit.SelectedIndex).ToString
            End Get
            Set(ByVal value As String)
                Me.SelectedItem = value
            End Set
        End Property

        ''' <summary>-1 for no selection; an index outside the list is ignored.</summary>
        Public Property SelectedIndex() As Integer
            Get
                Return cbxEdit.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                If value >= -1 AndAlso value < cbxEdit.Items.Count Then cbxEdit.SelectedIndex = value
            End Set
        End Property

        ''' <summary>The selected entry; setting selects the entry equal to the value's text.</summary>
        Public Property SelectedItem() As Object
            Get
                Return cbxEdit.SelectedItem
            End Get
            Set(ByVal value As Object)
                If value Is Nothing Then Return
                For i As Integer = 0 To cbxEdit.Items.Count - 1
                    If cbxEdit.Items(i).ToString = value.ToString Then
                        cbxEdit.SelectedIndex = i
                        Return
                    End If
                Next
            End Set
        End Property

        ''' <summary>A copy of the entries.</summary>
        Public ReadOnly Property Items() As Object()
            Get
                Dim objItems(cbxEdit.Items.Count - 1) As Object
                cbxEdit.Items.CopyTo(objItems, 0)
                Return objItems
            End Get
        End Property

        ''' <summary>The entries as texts; setting replaces them.</summary>
        Public Property StringData() As String()
            Get
                Dim strItems(cbxEdit.Items.Count - 1) As String
                For i As Integer = 0 To cbxEdit.Items.Count - 1
                    strItems(i) = cbxEdit.Items(i).ToString
                Next
                Return strItems
            End Get
            Set(ByVal value As String())
                cbxEdit.Items.Clear()
                If Not value Is Nothing Then
                    For Each strX As String In value
                        cbxEdit.Items.Add(strX)
                    Next
                End If
            End Set
        End Property

        Public Sub Add(ByVal objItem As Object)
            cbxEdit.Items.Add(objItem)
        End Sub

        Public Sub Clear()
            cbxEdit.Items.Clear()
        End Sub

        Private Sub cbxEdit_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxEdit.SelectedIndexChanged
            NotifyChanged()
        End Sub
    End Class

#End Region

#Region "ItemCheckBox"

    ''' <summary>An item with a check box; Text is the box's caption.</summary>
    Public Class ItemCheckBox
        Inherits Item

        Private WithEvents chkEdit As System.Windows.Forms.CheckBox
        Private eLastState As CheckState = System.Windows.Forms.CheckState.Unchecked

        Protected Friend Overrides Function CreateEditor() As System.Windows.Forms.Control
            chkEdit = New System.Windows.Forms.CheckBox
            chkEdit.UseMnemonic = False
            Return chkEdit
        End Function

        Friend Overrides ReadOnly Property RowHeight() As Integer
            Get
                If Me.Height <= 0 Then Return 0
                Return Math.Max(Me.Height, chkEdit.Font.Height + 4)
            End Get
        End Property

        Public Overrides Property Text() As String
            Get
                Return chkEdit.Text
            End Get
            Set(ByVal value As String)
                chkEdit.Text = value
            End Set
        End Property

        Public Property Checked() As Boolean
            Get
                Return chkEdit.Checked
            End Get
            Set(ByVal value As Boolean)
                chkEdit.Checked = value
            End Set
        End Property

        ''' <summary>Any value other than Unchecked or Indeterminate (e.g. True = -1) checks the box.</summary>
        Public Property CheckState() As CheckState
            Get
                Return chkEdit.CheckState
            End Get
            Set(ByVal value As CheckState)
                Select Case value
                    Case System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Indeterminate
                        chkEdit.CheckState = value
                    Case Else
                        chkEdit.CheckState = System.Windows.Forms.CheckState.Checked
                End Select
            End Set
        End Property

        Public Property ThreeState() As Boolean
            Get
                Return chkEdit.ThreeState
            End Get
            Set(ByVal value As Boolean)
                chkEdit.ThreeState = value
            End Set
        End Property

        ''' <summary>Accepted; a click always toggles the box.</summary>
        Public Property QuickChange As Boolean = True

        ''' <summary>Mono raises only one of the two events for a change: one ItemChanged per change.</summary>
        Private Sub chkEdit_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkEdit.CheckStateChanged, chkEdit.CheckedChanged
            If chkEdit.CheckState = eLastState Then Return
            eLastState = chkEdit.CheckState
            NotifyChanged()
        End Sub
    End Class

#End Region

#Region "ItemLink"

    ''' <summary>
    ''' An item whose text is clicked (raises ItemClick): underlined like a link, or framed like a
    ''' button with ButtonLike or Style Button.
    ''' </summary>
    Public Class ItemLink
        Inherits Item

        Private WithEvents lblLink As System.Windows.Forms.Label
        Private boolButtonLike As Boolean = False

        Protected Friend Overrides Function CreateEditor() As System.Windows.Forms.Control
            lblLink = New System.Windows.Forms.Label
            lblLink.AutoSize = False
            lblLink.UseMnemonic = False
            lblLink.Cursor = Cursors.Hand
            Return lblLink
        End Function

        Public Overrides Property Text() As String
            Get
                Return lblLink.Text
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                If value = lblLink.Text Then Return
                lblLink.Text = value
                NotifyChanged()
            End Set
        End Property

        Public Property ButtonLike() As Boolean
            Get
                Return boolButtonLike
            End Get
            Set(ByVal value As Boolean)
                boolButtonLike = value
                ApplyLook()
            End Set
        End Property

        Protected Overrides Sub ApplyLook()
            Dim boolButton As Boolean = boolButtonLike OrElse Me.Style = RescoItemStyle.Button
            lblLink.BorderStyle = If(boolButton AndAlso HasBorder, BorderStyle.FixedSingle, BorderStyle.None)
            lblLink.Font = New Font(lblLink.Font, If(boolButton, FontStyle.Regular, FontStyle.Underline))
            lblLink.ForeColor = If(Me.TextForeColor.IsEmpty, If(boolButton, SystemColors.ControlText, Color.Blue), Me.TextForeColor)
            If boolButton Then lblLink.BackColor = If(Me.TextBackColor.IsEmpty, SystemColors.Control, Me.TextBackColor)
            lblLink.TextAlign = ToContentAlignment(Me.TextAlign, False)
        End Sub

        Private Sub lblLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblLink.Click
            NotifyClick()
        End Sub

        Private Sub lblLink_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lblLink.FontChanged
            ' A new TextFont keeps the link underline.
            Dim boolButton As Boolean = boolButtonLike OrElse Me.Style = RescoItemStyle.Button
            If Not boolButton AndAlso Not lblLink.Font.Underline Then lblLink.Font = New Font(lblLink.Font, FontStyle.Underline)
        End Sub
    End Class

#End Region

End Namespace
