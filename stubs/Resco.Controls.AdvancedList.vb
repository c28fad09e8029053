' Stand-in for the AdvancedList control of Resco.Controls (Resco mobile controls for the .NET
' Compact Framework): a list that draws each data row with a row template of cells (image, text,
' separator) and reports taps on a cell. Called members only.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Resco.Controls

#Region " Enums "

    ''' <summary>
    ''' How rows are selected. The list only keeps the value: rows are selected by the code
    ''' through Row.Selected.
    ''' </summary>
    Public Enum SelectionMode
        One = 0
        MultiSimple = 1
        FullRowSelect = 2
    End Enum

    ''' <summary>
    ''' Where a cell puts its text or image inside its bounds. The designers of frm_Main and
    ''' frm_Details pass numbers: 0 (an image in a cell of its own size), 1 (the fixed footer
    ''' text of frm_Details, kept off the right edge by a trailing blank) and 2 (titles and
    ''' values).
    ''' </summary>
    Public Enum Alignment
        MiddleCenter = 0
        MiddleRight = 1
        MiddleLeft = 2
        TopLeft = 5
        BottomCenter = 6
        BottomRight = 7
        BottomLeft = 8
    End Enum

    ''' <summary>
    ''' Direction of the line of a SeparatorCell. Cells that do not set it are the thin vertical
    ''' lines of the designers; the designers pass 2 for the horizontal ones.
    ''' </summary>
    Public Enum SeparatorType
        Vertical = 1
        Horizontal = 2
    End Enum

    ''' <summary>
    ''' Frame of a cell. The designers pass other values as numbers (CType(3, BorderType)); any
    ''' value but None draws a thin frame in the list's GridColor.
    ''' </summary>
    Public Enum BorderType
        None = 0
    End Enum

#End Region

#Region " Cells "

    ''' <summary>
    ''' Where a cell takes its data from: ConstantData when set, else the row's value at
    ''' ColumnIndex. ColumnIndex -1 (the default) stands for the cell's own index in its template,
    ''' which is what the designers leave out (e.g. the text cell 1 of the menu template shows
    ''' column 1).
    ''' </summary>
    Public Class CellSource
        Private iColumnIndex As Integer = -1
        Private strConstantData As String = Nothing

        Public Property ColumnIndex() As Integer
            Get
                Return iColumnIndex
            End Get
            Set(ByVal value As Integer)
                iColumnIndex = value
            End Set
        End Property

        Public Property ConstantData() As String
            Get
                Return strConstantData
            End Get
            Set(ByVal value As String)
                strConstantData = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One cell of a row template: its rectangle in the row (Bounds; width -1 reaches the right
    ''' edge of the list), its data source and colours. The subclasses draw the data.
    ''' </summary>
    Public MustInherit Class Cell
        Private clrBackColor As Color = Color.Empty
        Private clrForeColor As Color = Color.Empty
        Private strName As String = ""
        Private alAlignment As Alignment = Alignment.TopLeft
        Private boolAutoHeight As Boolean = False
        Private rctBounds As Rectangle = New Rectangle(0, 0, 16, 16)
        Private csSource As New CellSource
        Private btBorder As BorderType = BorderType.None

        Public Property BackColor() As Color
            Get
                Return clrBackColor
            End Get
            Set(ByVal value As Color)
                clrBackColor = value
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return clrForeColor
            End Get
            Set(ByVal value As Color)
                clrForeColor = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return strName
            End Get
            Set(ByVal value As String)
                strName = value
            End Set
        End Property

        Public Property Alignment() As Alignment
            Get
                Return alAlignment
            End Get
            Set(ByVal value As Alignment)
                alAlignment = value
            End Set
        End Property

        ''' <summary>
        ''' A text cell with AutoHeight grows (and its row with it) to show all its wrapped text;
        ''' a separator with AutoHeight stretches along.
        ''' </summary>
        Public Property AutoHeight() As Boolean
            Get
                Return boolAutoHeight
            End Get
            Set(ByVal value As Boolean)
                boolAutoHeight = value
            End Set
        End Property

        Public Property Bounds() As Rectangle
            Get
                Return rctBounds
            End Get
            Set(ByVal value As Rectangle)
                rctBounds = value
            End Set
        End Property

        Public ReadOnly Property CellSource() As CellSource
            Get
                Return csSource
            End Get
        End Property

        Public Property Border() As BorderType
            Get
                Return btBorder
            End Get
            Set(ByVal value As BorderType)
                btBorder = value
            End Set
        End Property

        ''' <summary>
        ''' The data the cell shows in a row: ConstantData, or the row's value in the source
        ''' column (Nothing when the row has no such column).
        ''' </summary>
        Friend Function GetData(ByVal rowData As Row, ByVal iCellIndex As Integer) As Object
            If csSource.ConstantData IsNot Nothing Then Return csSource.ConstantData
            Dim iColumn As Integer = csSource.ColumnIndex
            If iColumn < 0 Then iColumn = iCellIndex
            Return rowData.GetValue(iColumn)
        End Function

        ''' <summary>
        ''' Height the cell needs for its data at the given width; the template height of the
        ''' cell unless the cell grows with its data.
        ''' </summary>
        Friend Overridable Function NeededHeight(ByVal g As Graphics, ByVal objData As Object, ByVal iWidth As Integer, ByVal fntDefault As Font) As Integer
            Return rctBounds.Height
        End Function

        ''' <summary>
        ''' Draws the cell's data into rctCell (already placed in the list).
        ''' </summary>
        Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal rctCell As Rectangle, ByVal objData As Object, ByVal lstOwner As AdvancedList)

        ''' <summary>
        ''' The point where content of the given size goes inside rctCell, after Alignment.
        ''' </summary>
        Protected Function AlignedLocation(ByVal rctCell As Rectangle, ByVal szContent As Size) As Point
            Dim iX As Integer = rctCell.X
            Dim iY As Integer = rctCell.Y
            Select Case alAlignment
                Case Alignment.MiddleCenter, Alignment.BottomCenter
                    iX = rctCell.X + (rctCell.Width - szContent.Width) \ 2
                Case Alignment.MiddleRight, Alignment.BottomRight
                    iX = rctCell.Right - szContent.Width
            End Select
            Select Case alAlignment
                Case Alignment.MiddleLeft, Alignment.MiddleCenter, Alignment.MiddleRight
                    iY = rctCell.Y + (rctCell.Height - szContent.Height) \ 2
                Case Alignment.BottomLeft, Alignment.BottomCenter, Alignment.BottomRight
                    iY = rctCell.Bottom - szContent.Height
            End Select
            Return New Point(iX, iY)
        End Function
    End Class

    ''' <summary>
    ''' Shows the image of ImageList at the index in its data (a number or a numeric string);
    ''' ImageIndex when the data is empty.
    ''' </summary>
    Public Class ImageCell
        Inherits Cell

        Private ilImageList As ImageList = Nothing
        Private iImageIndex As Integer = -1
        Private boolAutoTransparent As Boolean = False

        Public Property ImageList() As ImageList
            Get
                Return ilImageList
            End Get
            Set(ByVal value As ImageList)
                ilImageList = value
            End Set
        End Property

        Public Property ImageIndex() As Integer
            Get
                Return iImageIndex
            End Get
            Set(ByVal value As Integer)
                iImageIndex = value
            End Set
        End Property

        ''' <summary>
        ''' The colour of the image's top left pixel is drawn transparent (unless the image has
        ''' transparency of its own).
        ''' </summary>
        Public Property AutoTransparent() As Boolean
            Get
                Return boolAutoTransparent
            End Get
            Set(ByVal value As Boolean)
                boolAutoTransparent = value
            End Set
        End Property

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal rctCell As Rectangle, ByVal objData As Object, ByVal lstOwner As AdvancedList)
            If ilImageList Is Nothing Then Exit Sub
            Dim iIndex As Integer = iImageIndex
            If objData IsNot Nothing AndAlso Not TypeOf objData Is DBNull AndAlso objData.ToString <> "" Then
                If Not Integer.TryParse(objData.ToString, iIndex) Then Exit Sub
            End If
            If iIndex < 0 OrElse iIndex >= ilImageList.Images.Count Then Exit Sub

            Dim bmpImage As New Bitmap(ilImageList.Images(iIndex))
            Try
                If boolAutoTransparent Then
                    Dim clrKey As Color = bmpImage.GetPixel(0, 0)
                    If clrKey.A = 255 Then bmpImage.MakeTransparent(clrKey)
                End If
                Dim ptImage As Point = AlignedLocation(rctCell, bmpImage.Size)
                Dim gsState As Drawing2D.GraphicsState = g.Save()
                g.SetClip(rctCell, Drawing2D.CombineMode.Intersect)
                g.DrawImage(bmpImage, New Rectangle(ptImage, bmpImage.Size))
                g.Restore(gsState)
            Finally
                bmpImage.Dispose()
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Shows its data as text in TextFont and ForeColor. FormatString, when set, is a composite
    ''' format with the data as {0} (the footer text of frm_Details is a fixed format without {0}).
    ''' </summary>
    Public Class TextCell
        Inherits Cell

        Private fntTextFont As Font = Nothing
        Private strFormatString As String = Nothing

        Public Property TextFont() As Font
            Get
                Return fntTextFont
            End Get
            Set(ByVal value As Font)
                fntTextFont = value
            End Set
        End Property

        Public Property FormatString() As String
            Get
                Return strFormatString
            End Get
            Set(ByVal value As String)
                strFormatString = value
            End Set
        End Property

        Private Function GetText(ByVal objData As Object) As String
            Dim strText As String = ""
            If objData IsNot Nothing AndAlso Not TypeOf objData Is DBNull Then strText = objData.ToString
            If Not String.IsNullOrEmpty(strFormatString) Then
                Try
                    strText = String.Format(strFormatString, objData)
                Catch ex As FormatException
                End Try
            End If
            Return strText
        End Function

        ''' <summary>
        ''' Wrapped text for AutoHeight cells, one line cut with an ellipsis otherwise (line
        ''' breaks in the text still start new lines).
        ''' </summary>
        Private Function GetFormat() As StringFormat
            Dim sfText As New StringFormat
            If Not AutoHeight Then sfText.FormatFlags = StringFormatFlags.NoWrap
            sfText.Trimming = StringTrimming.EllipsisCharacter
            Select Case Alignment
                Case Alignment.MiddleCenter, Alignment.BottomCenter
                    sfText.Alignment = StringAlignment.Center
                Case Alignment.MiddleRight, Alignment.BottomRight
                    sfText.Alignment = StringAlignment.Far
                Case Else
                    sfText.Alignment = StringAlignment.Near
            End Select
            Select Case Alignment
                Case Alignment.MiddleLeft, Alignment.MiddleCenter, Alignment.MiddleRight
                    sfText.LineAlignment = StringAlignment.Center
                Case Alignment.BottomLeft, Alignment.BottomCenter, Alignment.BottomRight
                    sfText.LineAlignment = StringAlignment.Far
                Case Else
                    sfText.LineAlignment = StringAlignment.Near
            End Select
            Return sfText
        End Function

        Friend Overrides Function NeededHeight(ByVal g As Graphics, ByVal objData As Object, ByVal iWidth As Integer, ByVal fntDefault As Font) As Integer
            If Not AutoHeight Then Return Bounds.Height
            Dim strText As String = GetText(objData)
            If strText = "" Then Return Bounds.Height
            Dim fntUse As Font = If(fntTextFont, fntDefault)
            Using sfText As StringFormat = GetFormat()
                Dim szText As SizeF = g.MeasureString(strText, fntUse, Math.Max(1, iWidth), sfText)
                Return Math.Max(Bounds.Height, CInt(Math.Ceiling(szText.Height)))
            End Using
        End Function

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal rctCell As Rectangle, ByVal objData As Object, ByVal lstOwner As AdvancedList)
            Dim strText As String = GetText(objData)
            If strText = "" Then Exit Sub
            Dim fntUse As Font = If(fntTextFont, lstOwner.Font)
            Dim clrText As Color = If(ForeColor.IsEmpty, lstOwner.ForeColor, ForeColor)
            Using sfText As StringFormat = GetFormat()
                Using brText As New SolidBrush(clrText)
                    Dim gsState As Drawing2D.GraphicsState = g.Save()
                    g.SetClip(rctCell, Drawing2D.CombineMode.Intersect)
                    g.DrawString(strText, fntUse, brText, New RectangleF(rctCell.X, rctCell.Y, rctCell.Width, rctCell.Height), sfText)
                    g.Restore(gsState)
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A one pixel line through the middle of the cell: across for Horizontal, down for
    ''' Vertical (the default). ForeColor, else the list's GridColor.
    ''' </summary>
    Public Class SeparatorCell
        Inherits Cell

        Private stSeparatorType As SeparatorType = SeparatorType.Vertical

        Public Property SeparatorType() As SeparatorType
            Get
                Return stSeparatorType
            End Get
            Set(ByVal value As SeparatorType)
                stSeparatorType = value
            End Set
        End Property

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal rctCell As Rectangle, ByVal objData As Object, ByVal lstOwner As AdvancedList)
            Dim clrLine As Color = If(ForeColor.IsEmpty, lstOwner.GridColor, ForeColor)
            Using brLine As New SolidBrush(clrLine)
                If stSeparatorType = SeparatorType.Horizontal Then
                    g.FillRectangle(brLine, rctCell.X, rctCell.Y + (rctCell.Height - 1) \ 2, rctCell.Width, 1)
                Else
                    g.FillRectangle(brLine, rctCell.X + (rctCell.Width - 1) \ 2, rctCell.Y, 1, rctCell.Height)
                End If
            End Using
        End Sub
    End Class

#End Region

#Region " Templates "

    ''' <summary>
    ''' The cells of a row template, in the order they were added (the cell index of CellClick).
    ''' </summary>
    Public Class CellCollection
        Friend lstCells As New List(Of Cell)

        Public Sub Add(ByVal cellAdd As Cell)
            lstCells.Add(cellAdd)
        End Sub

        Public Sub Remove(ByVal cellRemove As Cell)
            lstCells.Remove(cellRemove)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Cell
            Get
                Return lstCells(index)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The look of a row: its height, back colour (Transparent or empty leaves the list's) and
    ''' cells.
    ''' </summary>
    Public Class RowTemplate
        Private strName As String = ""
        Private clrBackColor As Color = Color.Empty
        Private iHeight As Integer = 16
        Private ccCells As New CellCollection

        Public Property Name() As String
            Get
                Return strName
            End Get
            Set(ByVal value As String)
                strName = value
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return clrBackColor
            End Get
            Set(ByVal value As Color)
                clrBackColor = value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return iHeight
            End Get
            Set(ByVal value As Integer)
                iHeight = value
            End Set
        End Property

        Public ReadOnly Property CellTemplates() As CellCollection
            Get
                Return ccCells
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Cell
            Get
                Return ccCells(index)
            End Get
        End Property
    End Class

    Public Class TemplateCollection
        Friend lstTemplates As New List(Of RowTemplate)

        Public Sub Add(ByVal tmplAdd As RowTemplate)
            lstTemplates.Add(tmplAdd)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As RowTemplate
            Get
                Return lstTemplates(index)
            End Get
        End Property
    End Class

#End Region

#Region " Rows "

    ''' <summary>
    ''' A data row: its values (default property Item) and the templates it is drawn with,
    ''' TemplateIndex normally and SelectedTemplateIndex while Selected. Every change redraws the
    ''' list the row belongs to.
    ''' </summary>
    Public Class Row
        Private objValues() As Object
        Private iTemplateIndex As Integer
        Private iSelectedTemplateIndex As Integer
        Private boolSelected As Boolean = False
        Friend lstOwner As AdvancedList = Nothing

        Public Sub New(ByVal templateIndex As Integer, ByVal selectedTemplateIndex As Integer, ByVal columnCount As Integer)
            iTemplateIndex = templateIndex
            iSelectedTemplateIndex = selectedTemplateIndex
            ReDim objValues(Math.Max(columnCount, 0) - 1)
        End Sub

        Public Sub New(ByVal templateIndex As Integer, ByVal selectedTemplateIndex As Integer, ByVal values() As String)
            iTemplateIndex = templateIndex
            iSelectedTemplateIndex = selectedTemplateIndex
            ReDim objValues(values.Length - 1)
            Array.Copy(values, objValues, values.Length)
        End Sub

        ''' <summary>
        ''' The value in column index. Setting a column past the end adds columns.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return objValues(index)
            End Get
            Set(ByVal value As Object)
                If index >= objValues.Length Then ReDim Preserve objValues(index)
                objValues(index) = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property TemplateIndex() As Integer
            Get
                Return iTemplateIndex
            End Get
        End Property

        Public Property SelectedTemplateIndex() As Integer
            Get
                Return iSelectedTemplateIndex
            End Get
            Set(ByVal value As Integer)
                iSelectedTemplateIndex = value
                Changed()
            End Set
        End Property

        Public Property Selected() As Boolean
            Get
                Return boolSelected
            End Get
            Set(ByVal value As Boolean)
                boolSelected = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property CurrentTemplateIndex() As Integer
            Get
                If boolSelected Then Return iSelectedTemplateIndex
                Return iTemplateIndex
            End Get
        End Property

        ''' <summary>
        ''' The template the row is drawn with now (Nothing while the row is in no list).
        ''' </summary>
        Public ReadOnly Property Template() As RowTemplate
            Get
                If lstOwner Is Nothing Then Return Nothing
                Return lstOwner.Templates(CurrentTemplateIndex)
            End Get
        End Property

        ''' <summary>
        ''' The value for drawing: Nothing for a column the row does not have.
        ''' </summary>
        Friend Function GetValue(ByVal index As Integer) As Object
            If index < 0 OrElse index >= objValues.Length Then Return Nothing
            Return objValues(index)
        End Function

        Private Sub Changed()
            If lstOwner IsNot Nothing Then lstOwner.RefreshList()
        End Sub
    End Class

    ''' <summary>
    ''' A fixed row outside the data rows (the footer of frm_Details).
    ''' </summary>
    Public Class HeaderRow
        Inherits Row

        Public Sub New(ByVal templateIndex As Integer, ByVal values() As String)
            MyBase.New(templateIndex, templateIndex, values)
        End Sub
    End Class

    ''' <summary>
    ''' The data rows of a list; every change redraws the list.
    ''' </summary>
    Public Class RowCollection
        Private lstRows As New List(Of Row)
        Private lstOwner As AdvancedList

        Friend Sub New(ByVal owner As AdvancedList)
            lstOwner = owner
        End Sub

        Public Function Add(ByVal rowAdd As Row) As Integer
            rowAdd.lstOwner = lstOwner
            lstRows.Add(rowAdd)
            lstOwner.RefreshList()
            Return lstRows.Count - 1
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal rowInsert As Row)
            rowInsert.lstOwner = lstOwner
            lstRows.Insert(index, rowInsert)
            lstOwner.RefreshList()
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            lstRows(index).lstOwner = Nothing
            lstRows.RemoveAt(index)
            lstOwner.RefreshList()
        End Sub

        Public Sub Clear()
            For Each rowOld As Row In lstRows
                rowOld.lstOwner = Nothing
            Next
            lstRows.Clear()
            lstOwner.RefreshList()
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return lstRows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return lstRows(index)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' What CellClick and FooterClick report: the index of the cell in the row's current
    ''' template, the row's index in DataRows (-2 for the footer) and the row.
    ''' </summary>
    Public Class CellEventArgs
        Inherits EventArgs

        Private iCellIndex As Integer
        Private iRowIndex As Integer
        Private rowData As Row

        Public Sub New(ByVal cellIndex As Integer, ByVal rowIndex As Integer, ByVal dataRow As Row)
            iCellIndex = cellIndex
            iRowIndex = rowIndex
            rowData = dataRow
        End Sub

        Public ReadOnly Property CellIndex() As Integer
            Get
                Return iCellIndex
            End Get
        End Property

        Public ReadOnly Property RowIndex() As Integer
            Get
                Return iRowIndex
            End Get
        End Property

        Public ReadOnly Property DataRow() As Row
            Get
                Return rowData
            End Get
        End Property
    End Class

#End Region

#Region " AdvancedList "

    ''' <summary>
    ''' The list control. Rows are drawn top down with their current template and scroll with a
    ''' vertical scroll bar when they do not fit; the footer row (ShowFooter) stays at the
    ''' bottom. A click on a cell raises CellClick, on a footer cell FooterClick.
    ''' </summary>
    Public Class AdvancedList
        Inherits Control

#Region " Declarations "
        Public Event CellClick(ByVal sender As Object, ByVal e As CellEventArgs)
        Public Event FooterClick(ByVal sender As Object, ByVal e As CellEventArgs)

        Private rcDataRows As RowCollection
        Private tcTemplates As New TemplateCollection
        Private hrFooterRow As HeaderRow = Nothing
        Private boolShowFooter As Boolean = False
        Private boolBorder As Boolean = True
        Private boolGridLines As Boolean = True
        Private boolMultiSelect As Boolean = False
        Private clrGridColor As Color = Color.DarkGray
        Private smSelectionMode As SelectionMode = SelectionMode.One
        Private iScrollbarWidth As Integer = 13
        Private WithEvents vsbRows As VScrollBar
        ''' <summary>Focus was asked for while the list was hidden: taken when it shows.</summary>
        Private boolFocusPending As Boolean = False
        Private Shared gMeasure As Graphics = Graphics.FromImage(New Bitmap(1, 1))
#End Region

#Region " Constructor "
        Public Sub New()
            rcDataRows = New RowCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            vsbRows = New VScrollBar
            vsbRows.Visible = False
            vsbRows.SmallChange = 16
            Controls.Add(vsbRows)
        End Sub
#End Region

#Region " Properties "
        Public ReadOnly Property DataRows() As RowCollection
            Get
                Return rcDataRows
            End Get
        End Property

        Public ReadOnly Property Templates() As TemplateCollection
            Get
                Return tcTemplates
            End Get
        End Property

        Public Property FooterRow() As HeaderRow
            Get
                Return hrFooterRow
            End Get
            Set(ByVal value As HeaderRow)
                hrFooterRow = value
                If hrFooterRow IsNot Nothing Then hrFooterRow.lstOwner = Me
                RefreshList()
            End Set
        End Property

        Public Property ShowFooter() As Boolean
            Get
                Return boolShowFooter
            End Get
            Set(ByVal value As Boolean)
                boolShowFooter = value
                RefreshList()
            End Set
        End Property

        ''' <summary>A one pixel frame around the list in GridColor.</summary>
        Public Property Border() As Boolean
            Get
                Return boolBorder
            End Get
            Set(ByVal value As Boolean)
                boolBorder = value
                Invalidate()
            End Set
        End Property

        ''' <summary>A line in GridColor at the bottom of every row.</summary>
        Public Property GridLines() As Boolean
            Get
                Return boolGridLines
            End Get
            Set(ByVal value As Boolean)
                boolGridLines = value
                Invalidate()
            End Set
        End Property

        Public Property GridColor() As Color
            Get
                Return clrGridColor
            End Get
            Set(ByVal value As Color)
                clrGridColor = value
                Invalidate()
            End Set
        End Property

        Public Property MultiSelect() As Boolean
            Get
                Return boolMultiSelect
            End Get
            Set(ByVal value As Boolean)
                boolMultiSelect = value
            End Set
        End Property

        Public Property SelectionMode() As SelectionMode
            Get
                Return smSelectionMode
            End Get
            Set(ByVal value As SelectionMode)
                smSelectionMode = value
            End Set
        End Property

        Public Property ScrollbarWidth() As Integer
            Get
                Return iScrollbarWidth
            End Get
            Set(ByVal value As Integer)
                iScrollbarWidth = value
            End Set
        End Property
#End Region

#Region " Focus "
        ''' <summary>
        ''' As Control.Focus; a call while the list is hidden (the popup menus call Focus just
        ''' before they show the list) takes the focus as soon as it shows, so that LostFocus
        ''' follows when the user taps elsewhere.
        ''' </summary>
        Public Shadows Function Focus() As Boolean
            If CanFocus Then
                boolFocusPending = False
                Return MyBase.Focus()
            End If
            boolFocusPending = True
            Return False
        End Function

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then
                RefreshList()
                If boolFocusPending AndAlso CanFocus Then
                    boolFocusPending = False
                    MyBase.Focus()
                End If
            Else
                boolFocusPending = False
            End If
        End Sub
#End Region

#Region " Layout "
        ''' <summary>
        ''' The footer row's template while the footer is shown, else Nothing.
        ''' </summary>
        Private Function FooterTemplate() As RowTemplate
            If Not boolShowFooter OrElse hrFooterRow Is Nothing Then Return Nothing
            If hrFooterRow.CurrentTemplateIndex < 0 OrElse hrFooterRow.CurrentTemplateIndex >= tcTemplates.lstTemplates.Count Then Return Nothing
            Return tcTemplates(hrFooterRow.CurrentTemplateIndex)
        End Function

        Private Function FooterHeight() As Integer
            Dim tmplFooter As RowTemplate = FooterTemplate()
            If tmplFooter Is Nothing Then Return 0
            Return tmplFooter.Height
        End Function

        ''' <summary>
        ''' The template of a data row (Nothing for an index without a template).
        ''' </summary>
        Private Function RowTemplateOf(ByVal rowData As Row) As RowTemplate
            Dim iIndex As Integer = rowData.CurrentTemplateIndex
            If iIndex < 0 OrElse iIndex >= tcTemplates.lstTemplates.Count Then Return Nothing
            Return tcTemplates(iIndex)
        End Function

        ''' <summary>
        ''' Places the cells of a row drawn iWidth pixels wide at the top left (0, 0): width -1
        ''' reaches the right edge; AutoHeight text cells grow to their text, AutoHeight cells
        ''' beside them stretch, cells below them move down. Returns the row height.
        ''' </summary>
        Private Function LayoutRow(ByVal tmplRow As RowTemplate, ByVal rowData As Row, ByVal iWidth As Integer, ByRef rctCells() As Rectangle) As Integer
            Dim iCount As Integer = tmplRow.CellTemplates.lstCells.Count
            ReDim rctCells(iCount - 1)
            Dim iGrow As Integer = 0
            Dim iGrowBottom As Integer = 0
            For iCell As Integer = 0 To iCount - 1
                Dim cellT As Cell = tmplRow.CellTemplates(iCell)
                Dim rctCell As Rectangle = cellT.Bounds
                If rctCell.Width < 0 Then rctCell.Width = Math.Max(0, iWidth - rctCell.X)
                If rctCell.Height < 0 Then rctCell.Height = Math.Max(0, tmplRow.Height - rctCell.Y)
                rctCells(iCell) = rctCell
                If cellT.AutoHeight AndAlso TypeOf cellT Is TextCell Then
                    Dim iExtra As Integer = cellT.NeededHeight(gMeasure, cellT.GetData(rowData, iCell), rctCell.Width, Font) - rctCell.Height
                    If iExtra > iGrow Then
                        iGrow = iExtra
                        iGrowBottom = rctCell.Bottom
                    End If
                End If
            Next
            If iGrow > 0 Then
                For iCell As Integer = 0 To iCount - 1
                    Dim cellT As Cell = tmplRow.CellTemplates(iCell)
                    If rctCells(iCell).Y >= iGrowBottom Then
                        rctCells(iCell).Y += iGrow
                    ElseIf cellT.AutoHeight Then
                        rctCells(iCell).Height += iGrow
                    End If
                Next
            End If
            Return tmplRow.Height + iGrow
        End Function

        Private Function RowHeight(ByVal rowData As Row, ByVal iWidth As Integer) As Integer
            Dim tmplRow As RowTemplate = RowTemplateOf(rowData)
            If tmplRow Is Nothing Then Return 0
            Dim rctCells() As Rectangle = Nothing
            Return LayoutRow(tmplRow, rowData, iWidth, rctCells)
        End Function

        ''' <summary>
        ''' Width of the rows: the client width less the scroll bar while it shows.
        ''' </summary>
        Private Function RowWidth() As Integer
            If vsbRows.Visible Then Return ClientSize.Width - vsbRows.Width
            Return ClientSize.Width
        End Function

        ''' <summary>
        ''' Measures the rows, shows or hides the scroll bar and redraws the list. Called on
        ''' every change of rows, values, templates in use or size.
        ''' </summary>
        Friend Sub RefreshList()
            ' Not yet built (the base constructor already resizes).
            If vsbRows Is Nothing Then Exit Sub
            Dim iAreaHeight As Integer = Math.Max(0, ClientSize.Height - FooterHeight())
            Dim iTotal As Integer = 0
            For iRow As Integer = 0 To rcDataRows.Count - 1
                iTotal += RowHeight(rcDataRows(iRow), ClientSize.Width)
            Next
            Dim boolScroll As Boolean = iTotal > iAreaHeight AndAlso iAreaHeight > 0
            If boolScroll Then
                Dim iBarWidth As Integer = SystemInformation.VerticalScrollBarWidth
                ' Rows wrap narrower beside the scroll bar: measure again.
                iTotal = 0
                For iRow As Integer = 0 To rcDataRows.Count - 1
                    iTotal += RowHeight(rcDataRows(iRow), ClientSize.Width - iBarWidth)
                Next
                vsbRows.Bounds = New Rectangle(ClientSize.Width - iBarWidth, 0, iBarWidth, iAreaHeight)
                vsbRows.Minimum = 0
                vsbRows.Maximum = iTotal - 1
                vsbRows.LargeChange = Math.Max(1, iAreaHeight)
                If vsbRows.Value > iTotal - iAreaHeight Then vsbRows.Value = Math.Max(0, iTotal - iAreaHeight)
                vsbRows.Visible = True
            Else
                vsbRows.Visible = False
                vsbRows.Value = 0
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            RefreshList()
        End Sub

        Private Sub vsbRows_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles vsbRows.ValueChanged
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not vsbRows.Visible Then Exit Sub
            Dim iMax As Integer = Math.Max(0, vsbRows.Maximum - vsbRows.LargeChange + 1)
            vsbRows.Value = Math.Min(iMax, Math.Max(0, vsbRows.Value - Math.Sign(e.Delta) * vsbRows.SmallChange * 3))
        End Sub
#End Region

#Region " Drawing "
        ''' <summary>
        ''' Draws one row with its template at (0, iTop), iWidth wide.
        ''' </summary>
        Private Sub DrawRow(ByVal g As Graphics, ByVal tmplRow As RowTemplate, ByVal rowData As Row, ByVal iTop As Integer, ByVal iWidth As Integer)
            Dim rctCells() As Rectangle = Nothing
            Dim iHeight As Integer = LayoutRow(tmplRow, rowData, iWidth, rctCells)
            If tmplRow.BackColor.A > 0 Then
                Using brBack As New SolidBrush(tmplRow.BackColor)
                    g.FillRectangle(brBack, 0, iTop, iWidth, iHeight)
                End Using
            End If
            For iCell As Integer = 0 To rctCells.Length - 1
                Dim cellT As Cell = tmplRow.CellTemplates(iCell)
                Dim rctCell As Rectangle = rctCells(iCell)
                rctCell.Offset(0, iTop)
                If cellT.BackColor.A > 0 Then
                    Using brCell As New SolidBrush(cellT.BackColor)
                        g.FillRectangle(brCell, rctCell)
                    End Using
                End If
                cellT.Draw(g, rctCell, cellT.GetData(rowData, iCell), Me)
                If cellT.Border <> BorderType.None Then
                    Using penBorder As New Pen(clrGridColor)
                        g.DrawRectangle(penBorder, rctCell.X, rctCell.Y, rctCell.Width - 1, rctCell.Height - 1)
                    End Using
                End If
            Next
            If boolGridLines Then
                Using penGrid As New Pen(clrGridColor)
                    g.DrawLine(penGrid, 0, iTop + iHeight - 1, iWidth - 1, iTop + iHeight - 1)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim iWidth As Integer = RowWidth()
            Dim iFooter As Integer = FooterHeight()
            Dim iAreaHeight As Integer = ClientSize.Height - iFooter

            Dim gsState As Drawing2D.GraphicsState = g.Save()
            g.SetClip(New Rectangle(0, 0, iWidth, iAreaHeight), Drawing2D.CombineMode.Intersect)
            Dim iTop As Integer = -vsbRows.Value
            For iRow As Integer = 0 To rcDataRows.Count - 1
                If iTop >= iAreaHeight Then Exit For
                Dim tmplRow As RowTemplate = RowTemplateOf(rcDataRows(iRow))
                If tmplRow IsNot Nothing Then
                    Dim iHeight As Integer = RowHeight(rcDataRows(iRow), iWidth)
                    If iTop + iHeight > 0 Then DrawRow(g, tmplRow, rcDataRows(iRow), iTop, iWidth)
                    iTop += iHeight
                End If
            Next
            g.Restore(gsState)

            If iFooter > 0 Then
                gsState = g.Save()
                g.SetClip(New Rectangle(0, iAreaHeight, ClientSize.Width, iFooter), Drawing2D.CombineMode.Intersect)
                DrawRow(g, FooterTemplate(), hrFooterRow, iAreaHeight, ClientSize.Width)
                g.Restore(gsState)
            End If

            If boolBorder Then
                Using penBorder As New Pen(clrGridColor)
                    g.DrawRectangle(penBorder, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
                End Using
            End If
        End Sub
#End Region

#Region " Mouse "
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If Not Focused Then Focus()
        End Sub

        ''' <summary>
        ''' The index of the cell of the row (placed at iTop) that holds the point, or -1. Where cells
        ''' overlap, the one drawn last (on top) gets it.
        ''' </summary>
        Private Function HitCell(ByVal tmplRow As RowTemplate, ByVal rowData As Row, ByVal iTop As Integer, ByVal iWidth As Integer, ByVal ptHit As Point) As Integer
            Dim rctCells() As Rectangle = Nothing
            LayoutRow(tmplRow, rowData, iWidth, rctCells)
            For iCell As Integer = rctCells.Length - 1 To 0 Step -1
                Dim rctCell As Rectangle = rctCells(iCell)
                rctCell.Offset(0, iTop)
                If rctCell.Contains(ptHit) Then Return iCell
            Next
            Return -1
        End Function

        ''' <summary>
        ''' A left click on a cell raises CellClick (a data row) or FooterClick (the footer).
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim ptHit As New Point(e.X, e.Y)
            Dim iFooter As Integer = FooterHeight()
            Dim iAreaHeight As Integer = ClientSize.Height - iFooter
            Dim iCell As Integer

            If iFooter > 0 AndAlso e.Y >= iAreaHeight AndAlso e.Y < ClientSize.Height Then
                iCell = HitCell(FooterTemplate(), hrFooterRow, iAreaHeight, ClientSize.Width, ptHit)
                If iCell >= 0 Then RaiseEvent FooterClick(Me, New CellEventArgs(iCell, -2, hrFooterRow))
                Exit Sub
            End If

            Dim iWidth As Integer = RowWidth()
            If e.X < 0 OrElse e.X >= iWidth OrElse e.Y < 0 OrElse e.Y >= iAreaHeight Then Exit Sub
            Dim iTop As Integer = -vsbRows.Value
            For iRow As Integer = 0 To rcDataRows.Count - 1
                Dim rowData As Row = rcDataRows(iRow)
                Dim tmplRow As RowTemplate = RowTemplateOf(rowData)
                If tmplRow IsNot Nothing Then
                    Dim iHeight As Integer = RowHeight(rowData, iWidth)
                    If e.Y >= iTop AndAlso e.Y < iTop + iHeight Then
                        iCell = HitCell(tmplRow, rowData, iTop, iWidth, ptHit)
                        If iCell >= 0 Then RaiseEvent CellClick(Me, New CellEventArgs(iCell, iRow, rowData))
                        Exit Sub
                    End If
                    iTop += iHeight
                End If
            Next
        End Sub
#End Region

    End Class

#End Region

End Namespace
