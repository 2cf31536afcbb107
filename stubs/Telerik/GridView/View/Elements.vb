' Stand-in for the grid's visual elements of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): the grid element, the table with its visible row elements, the cell
' elements, and the grid's drag-and-drop service. RadGridView.RefreshView builds the rows that fit.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D

Namespace Telerik.WinControls.UI

    ''' <summary>The grid's root element: the table above the paging panel.</summary>
    Public Class RadGridViewElement
        Inherits LightVisualElement

        Private _TableElement As GridTableElement
        Private _PagingPanelElement As PagingPanelElement
        Friend _Grid As RadGridView

        Protected Overrides Sub CreateChildElements()
            _TableElement = New GridTableElement()
            _PagingPanelElement = New PagingPanelElement()
            Children.Add(_TableElement)
            Children.Add(_PagingPanelElement)
        End Sub

        Public ReadOnly Property TableElement As GridTableElement
            Get
                Return _TableElement
            End Get
        End Property

        Public ReadOnly Property PagingPanelElement As PagingPanelElement
            Get
                Return _PagingPanelElement
            End Get
        End Property

        Public ReadOnly Property CurrentColumn As GridViewColumn
            Get
                Return _Grid.CurrentColumn
            End Get
        End Property

        Public ReadOnly Property EditorManager As GridViewEditManager
            Get
                Return _Grid.EditManager
            End Get
        End Property

        ''' <summary>The grid's service of type T (its RadGridViewDragDropService); Nothing for other types.</summary>
        Public Function GetService(Of T As Class)() As T
            Return TryCast(_Grid.DragDropService, T)
        End Function

        ''' <summary>The paging panel (when visible) at the bottom with its desired height, the table above it.</summary>
        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim lnPaging As Single = If(_PagingPanelElement.Visibility = ElementVisibility.Collapsed, 0, Math.Min(_PagingPanelElement.DesiredSize.Height, poClient.Height))
            Dim loTable As New RectangleF(poClient.X, poClient.Y, poClient.Width, poClient.Height - lnPaging)
            If _Grid IsNot Nothing Then _Grid.OnTableArranged(Rectangle.Round(loTable))
            _TableElement.Arrange(loTable)
            _PagingPanelElement.Arrange(New RectangleF(poClient.X, poClient.Bottom - lnPaging, poClient.Width, lnPaging))
        End Sub
    End Class

    ''' <summary>The bar under the table (hidden until shown); its first child is a command bar for the footer's parts.</summary>
    Public Class PagingPanelElement
        Inherits LightVisualElement

        Protected Overrides Sub CreateChildElements()
            Children.Add(New RadCommandBarElement())
            Visibility = ElementVisibility.Collapsed
            BackColor = SystemColors.Control
        End Sub
    End Class

    ''' <summary>
    ''' The data area: the header row, the new row and the data rows that fit, each at the slot RefreshView gave it.
    ''' VScrollBar.Value is the first data row shown, HScrollBar.Value the horizontal offset in pixels.
    ''' </summary>
    Public Class GridTableElement
        Inherits LightVisualElement

        Friend _Grid As RadGridView
        Private _RowHeight As Integer = 24
        Private ReadOnly _VisualRows As New GridVisualRowsCollection()
        Private ReadOnly _HScrollBar As New RadScrollBarElement()
        Private ReadOnly _VScrollBar As New RadScrollBarElement()

        Public Property RowHeight As Integer
            Get
                Return _RowHeight
            End Get
            Set(value As Integer)
                _RowHeight = Math.Max(8, value)
                UpdateView()
            End Set
        End Property

        Public ReadOnly Property VisualRows As GridVisualRowsCollection
            Get
                Return _VisualRows
            End Get
        End Property

        Public ReadOnly Property HScrollBar As RadScrollBarElement
            Get
                Return _HScrollBar
            End Get
        End Property

        Public ReadOnly Property VScrollBar As RadScrollBarElement
            Get
                Return _VScrollBar
            End Get
        End Property

        ''' <summary>The element showing poRow; Nothing when the row is scrolled out of view.</summary>
        Public Function GetRowElement(poRow As GridViewRowInfo) As GridRowElement
            Return _VisualRows.FirstOrDefault(Function(x) x.RowInfo Is poRow)
        End Function

        Public Sub ScrollToRow(poRow As GridViewRowInfo)
            If _Grid IsNot Nothing Then _Grid.ScrollToRow(poRow)
        End Sub

        ''' <summary>Builds the visible rows again from the grid's current state.</summary>
        Public Sub UpdateView()
            If _Grid IsNot Nothing Then _Grid.RefreshView()
        End Sub

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Return availableSize
        End Function

        ''' <summary>Each row is measured and arranged at its slot (rows may be built during a layout pass).</summary>
        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            For Each loRow As GridRowElement In Children.OfType(Of GridRowElement)()
                loRow.Measure(loRow.Slot.Size)
                loRow.Arrange(New RectangleF(poClient.X + loRow.Slot.X, poClient.Y + loRow.Slot.Y, loRow.Slot.Width, loRow.Slot.Height))
            Next
        End Sub
    End Class

    Public Class GridVisualRowsCollection
        Inherits Collection(Of GridRowElement)
    End Class

    Public Class GridVisualElement
        Inherits LightVisualElement

        ''' <summary>The grid that shows the element.</summary>
        Public Overridable ReadOnly Property GridControl As RadGridView
            Get
                Return TryCast(If(ElementTree Is Nothing, Nothing, ElementTree.Control), RadGridView)
            End Get
        End Property
    End Class

    ''' <summary>Shows one row: the indicator on its left, then its cells at their slots.</summary>
    Public Class GridRowElement
        Inherits GridVisualElement

        Friend _RowInfo As GridViewRowInfo
        Friend _TableElement As GridTableElement
        ''' <summary>Position in the table (table coordinates).</summary>
        Friend Slot As Rectangle

        Public ReadOnly Property RowInfo As GridViewRowInfo
            Get
                Return _RowInfo
            End Get
        End Property

        Public ReadOnly Property TableElement As GridTableElement
            Get
                Return _TableElement
            End Get
        End Property

        Public Overrides ReadOnly Property GridControl As RadGridView
            Get
                Return If(_TableElement Is Nothing, MyBase.GridControl, _TableElement._Grid)
            End Get
        End Property

        ''' <summary>A picture of the row as it is shown, on poBackground, scaled by poScale (the angle is not applied).</summary>
        Public Function GetAsBitmap(poBackground As Brush, pnAngle As Single, poScale As SizeF) As Bitmap
            Dim loBounds As Rectangle = Bounds
            Dim loBitmap As New Bitmap(Math.Max(1, CInt(loBounds.Width * poScale.Width)), Math.Max(1, CInt(loBounds.Height * poScale.Height)))
            Using g As Graphics = Graphics.FromImage(loBitmap)
                g.ScaleTransform(poScale.Width, poScale.Height)
                g.TranslateTransform(-loBounds.X, -loBounds.Y)
                If poBackground IsNot Nothing Then g.FillRectangle(poBackground, loBounds)
                Paint(g)
            End Using
            Return loBitmap
        End Function

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Return availableSize
        End Function

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim loBounds As Rectangle = Bounds
            For Each loCell As GridCellElement In Children.OfType(Of GridCellElement)()
                loCell.Measure(loCell.Slot.Size)
                loCell.Arrange(New RectangleF(loBounds.X + loCell.Slot.X, loBounds.Y + loCell.Slot.Y, loCell.Slot.Width, loCell.Slot.Height))
            Next
        End Sub

        ''' <summary>The row's fill and text, then its indicator: current row, new row, error.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
            MyBase.PaintElement(g)
            If _RowInfo Is Nothing OrElse _TableElement Is Nothing Then Return
            Dim loBox As New Rectangle(Bounds.X, Bounds.Y, RadGridView.IndicatorWidth, Bounds.Height)
            g.FillRectangle(SystemBrushes.Control, loBox)
            g.DrawRectangle(SystemPens.ControlDark, loBox.X, loBox.Y, loBox.Width - 1, loBox.Height - 1)
            Dim lnMiddle As Integer = loBox.Y + loBox.Height \ 2
            If Not String.IsNullOrEmpty(_RowInfo.ErrorText) Then
                g.FillEllipse(Brushes.Red, loBox.X + 3, lnMiddle - 6, 12, 12)
                TextRenderer.DrawText(g, "!", Control.DefaultFont, New Rectangle(loBox.X + 3, lnMiddle - 6, 12, 12), Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ElseIf _RowInfo.IsCurrent Then
                g.FillPolygon(SystemBrushes.ControlText, {New Point(loBox.X + 6, lnMiddle - 4), New Point(loBox.X + 10, lnMiddle), New Point(loBox.X + 6, lnMiddle + 4)})
            ElseIf TypeOf _RowInfo Is GridViewNewRowInfo Then
                TextRenderer.DrawText(g, "*", Control.DefaultFont, loBox, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub
    End Class

    Public Class GridDataRowElement
        Inherits GridRowElement
    End Class

    ''' <summary>The new row: its prompt (NewRowText) while it is not current, its cells while it is.</summary>
    Public Class GridNewRowElement
        Inherits GridRowElement
    End Class

    Public Class GridSummaryRowElement
        Inherits GridRowElement
    End Class

    ''' <summary>The row of column headers.</summary>
    Public Class GridTableHeaderRowElement
        Inherits GridRowElement
    End Class

    ''' <summary>An element showing one cell of a row.</summary>
    Public Class GridCellElement
        Inherits GridVisualElement

        Friend _ColumnInfo As GridViewColumn
        Friend _RowElement As GridRowElement
        ''' <summary>Position in the row (row coordinates).</summary>
        Friend Slot As Rectangle

        Public ReadOnly Property ColumnInfo As GridViewColumn
            Get
                Return _ColumnInfo
            End Get
        End Property

        Public ReadOnly Property RowInfo As GridViewRowInfo
            Get
                Return If(_RowElement Is Nothing, Nothing, _RowElement.RowInfo)
            End Get
        End Property

        Public ReadOnly Property RowElement As GridRowElement
            Get
                Return _RowElement
            End Get
        End Property

        Public Overrides ReadOnly Property GridControl As RadGridView
            Get
                Return If(_RowElement Is Nothing, MyBase.GridControl, _RowElement.GridControl)
            End Get
        End Property

        ''' <summary>Kept as set: borders are drawn solid.</summary>
        Public Property BorderGradientStyle As GradientStyles = GradientStyles.Solid

        ''' <summary>A cell takes the size it is given; its children (an editor, own content) are measured in it.</summary>
        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            For Each loChild As RadElement In Children
                loChild.Measure(availableSize)
            Next
            Return availableSize
        End Function
    End Class

    ''' <summary>A column header.</summary>
    Public Class GridHeaderCellElement
        Inherits GridCellElement

        Public Sub New(poColumn As GridViewColumn, poRow As GridRowElement)
            _ColumnInfo = poColumn
            _RowElement = poRow
        End Sub
    End Class

    ''' <summary>The corner above the row indicators.</summary>
    Public Class GridTableHeaderCellElement
        Inherits GridCellElement

        Public Sub New(poColumn As GridViewColumn, poRow As GridRowElement)
            _ColumnInfo = poColumn
            _RowElement = poRow
        End Sub
    End Class

    ''' <summary>
    ''' A cell showing a value: SetContent puts the column's text for Value into the element (SetContentCore);
    ''' derived cells may show it through children of their own instead.
    ''' </summary>
    Public Class GridDataCellElement
        Inherits GridCellElement

        Public Sub New(column As GridViewColumn, row As GridRowElement)
            Initialize(column, row)
        End Sub

        Public Overridable Sub Initialize(column As GridViewColumn, row As GridRowElement)
            _ColumnInfo = column
            _RowElement = row
        End Sub

        ''' <summary>The cell's value; setting it writes the row (the bound item's property).</summary>
        Public Property Value As Object
            Get
                Return If(RowInfo Is Nothing OrElse _ColumnInfo Is Nothing, Nothing, RowInfo.GetValue(_ColumnInfo))
            End Get
            Set(value As Object)
                If RowInfo IsNot Nothing AndAlso _ColumnInfo IsNot Nothing Then RowInfo.SetValue(_ColumnInfo, value)
                SetContent()
            End Set
        End Property

        Public ReadOnly Property IsCurrent As Boolean
            Get
                Return RowInfo IsNot Nothing AndAlso RowInfo.IsCurrent AndAlso _ColumnInfo IsNot Nothing AndAlso _ColumnInfo.IsCurrent
            End Get
        End Property

        Public Overridable Sub SetContent()
            SetContentCore(Value)
        End Sub

        Protected Overridable Sub SetContentCore(value As Object)
            Text = If(_ColumnInfo Is Nothing, "", _ColumnInfo.FormatValue(value))
        End Sub

        ''' <summary>Called when a property of the cell's column changed (Width, WrapText).</summary>
        Protected Overridable Sub OnColumnPropertyChanged(e As RadPropertyChangedEventArgs)
            If e.Property Is GridViewColumn.WrapTextProperty Then TextWrap = CBool(e.NewValue)
        End Sub

        Friend Sub DoColumnPropertyChanged(e As RadPropertyChangedEventArgs)
            OnColumnPropertyChanged(e)
        End Sub

        ''' <summary>A check box column's cell draws its box.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
            MyBase.PaintElement(g)
            If TypeOf _ColumnInfo Is GridViewCheckBoxColumn AndAlso RowInfo IsNot Nothing Then
                Dim loBox As New Rectangle(Bounds.X + (Bounds.Width - 13) \ 2, Bounds.Y + (Bounds.Height - 13) \ 2, 13, 13)
                Dim llChecked As Boolean = TypeOf Value Is Boolean AndAlso CBool(Value)
                ControlPaint.DrawCheckBox(g, loBox, If(llChecked, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            End If
        End Sub
    End Class

    Public Class GridComboBoxCellElement
        Inherits GridDataCellElement

        Public Sub New(column As GridViewColumn, row As GridRowElement)
            MyBase.New(column, row)
        End Sub
    End Class

    Public Class GridBrowseCellElement
        Inherits GridDataCellElement

        Public Sub New(column As GridViewColumn, row As GridRowElement)
            MyBase.New(column, row)
        End Sub
    End Class

    Public Class GridDateTimeCellElement
        Inherits GridDataCellElement

        Public Sub New(column As GridViewColumn, row As GridRowElement)
            MyBase.New(column, row)
        End Sub
    End Class

    ''' <summary>What the grid's own row drag carries: the row element being dragged.</summary>
    Public Class SnapshotDragItem
        Public Sub New(poItem As RadItem)
            Item = poItem
        End Sub

        Public ReadOnly Property Item As RadItem
    End Class

    ''' <summary>
    ''' The grid's drag-and-drop service. When no handler did the drop (Handled), a SnapshotDragItem dropped on
    ''' a data row of the same grid moves the dragged row there (AllowRowReorder).
    ''' </summary>
    Public Class RadGridViewDragDropService
        Inherits RadDragDropService

        Private ReadOnly _Grid As RadGridView

        Friend Sub New(poGrid As RadGridView)
            _Grid = poGrid
        End Sub

        Protected Overrides Sub OnPreviewDragOver(e As RadDragOverEventArgs)
            If TypeOf e.DragInstance Is SnapshotDragItem Then e.CanDrop = TargetRow(e.HitTarget) IsNot Nothing
            MyBase.OnPreviewDragOver(e)
        End Sub

        Protected Overrides Sub OnPreviewDragDrop(e As RadDropEventArgs)
            MyBase.OnPreviewDragDrop(e)
            Dim loSnapshot As SnapshotDragItem = TryCast(e.DragInstance, SnapshotDragItem)
            Dim loTarget As GridDataRowElement = TargetRow(e.HitTarget)
            If e.Handled OrElse loSnapshot Is Nothing OrElse loTarget Is Nothing Then Return
            Dim loDragged As GridRowElement = TryCast(loSnapshot.Item, GridRowElement)
            If loDragged Is Nothing OrElse loDragged.RowInfo Is Nothing Then Return
            Dim liTarget As Integer = loTarget.RowInfo.Index + If(e.DropLocation.Y > loTarget.Size.Height \ 2, 1, 0)
            _Grid.MoveRow(loDragged.RowInfo, liTarget)
        End Sub

        Private Function TargetRow(poHitTarget As Object) As GridDataRowElement
            Dim loRow As GridDataRowElement = TryCast(poHitTarget, GridDataRowElement)
            If loRow Is Nothing OrElse loRow.GridControl IsNot _Grid Then Return Nothing
            Return loRow
        End Function
    End Class

End Namespace
