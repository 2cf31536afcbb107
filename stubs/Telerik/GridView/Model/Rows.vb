' Stand-in for the grid rows and cells of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): rows over bound items or their own values, cells, row collections.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports Telerik.WinControls.Data

Namespace Telerik.WinControls.UI

    ''' <summary>Value helpers shared by the grid types.</summary>
    Friend Module GridData

        ''' <summary>Equal values; Nothing, DBNull and the empty string count as the same empty value.</summary>
        Public Function ValuesEqual(poA As Object, poB As Object) As Boolean
            Return Object.Equals(Normalize(poA), Normalize(poB))
        End Function

        Private Function Normalize(poValue As Object) As Object
            If poValue Is DBNull.Value OrElse (TypeOf poValue Is String AndAlso CStr(poValue) = "") Then Return Nothing
            Return poValue
        End Function

        ''' <summary>
        ''' poValue as poType (culture-aware text conversion); empty values become Nothing. Throws when it does not convert.
        ''' </summary>
        Public Function ConvertValue(poValue As Object, poType As Type) As Object
            poValue = Normalize(poValue)
            If poValue Is Nothing OrElse poType Is Nothing Then Return poValue
            Dim loType As Type = If(Nullable.GetUnderlyingType(poType), poType)
            If loType Is GetType(Object) OrElse loType.IsInstanceOfType(poValue) Then Return poValue
            Dim loConverter As TypeConverter = TypeDescriptor.GetConverter(loType)
            If loConverter.CanConvertFrom(poValue.GetType()) Then Return loConverter.ConvertFrom(Nothing, CultureInfo.CurrentCulture, poValue)
            Return Convert.ChangeType(poValue, loType, CultureInfo.CurrentCulture)
        End Function
    End Module

    ''' <summary>Compares objects by reference, so bound items that override Equals keep their own rows.</summary>
    Friend NotInheritable Class ReferenceComparer
        Implements IEqualityComparer(Of Object)

        Public Shared ReadOnly Instance As New ReferenceComparer()

        Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return x Is y
        End Function

        Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            Return RuntimeHelpers.GetHashCode(obj)
        End Function
    End Class

    ''' <summary>
    ''' A row of a template. A bound row reads and writes the cells of bound columns through the properties of
    ''' DataBoundItem; other cells keep their values in the row.
    ''' </summary>
    Public Class GridViewRowInfo
        Private ReadOnly _ViewTemplate As GridViewTemplate
        Private ReadOnly _DataBoundItem As Object
        Private ReadOnly _Values As New Dictionary(Of GridViewColumn, Object)
        Private ReadOnly _CellInfos As New Dictionary(Of GridViewColumn, GridViewCellInfo)
        Private _Cells As GridViewCellInfoCollection
        Private _CellsVersion As Integer = -1
        Private _ErrorText As String = ""

        Public Sub New(poViewTemplate As GridViewTemplate)
            Me.New(poViewTemplate, Nothing)
        End Sub

        Friend Sub New(poViewTemplate As GridViewTemplate, poDataBoundItem As Object)
            _ViewTemplate = poViewTemplate
            _DataBoundItem = poDataBoundItem
        End Sub

        Public ReadOnly Property ViewTemplate As GridViewTemplate
            Get
                Return _ViewTemplate
            End Get
        End Property

        Public ReadOnly Property DataBoundItem As Object
            Get
                Return _DataBoundItem
            End Get
        End Property

        Public Property Tag As Object

        ''' <summary>Shown as a mark in the row's indicator, with the text as its tool tip.</summary>
        Public Property ErrorText As String
            Get
                Return _ErrorText
            End Get
            Set(value As String)
                _ErrorText = If(value, "")
                InvalidateRow()
            End Set
        End Property

        ''' <summary>Position in the template's Rows; -1 for the new row.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return _ViewTemplate.Rows.IndexOf(Me)
            End Get
        End Property

        ''' <summary>The row's own height in pixels; -1 takes the table's RowHeight (or the wrapped text's height).</summary>
        Public Property Height As Integer = -1

        Public ReadOnly Property Cells As GridViewCellInfoCollection
            Get
                If _CellsVersion <> _ViewTemplate.ColumnsVersion OrElse _Cells Is Nothing Then
                    Dim loCells As New List(Of GridViewCellInfo)
                    For Each loColumn As GridViewDataColumn In _ViewTemplate.Columns
                        Dim loCell As GridViewCellInfo = Nothing
                        If Not _CellInfos.TryGetValue(loColumn, loCell) Then
                            loCell = New GridViewCellInfo(Me, loColumn)
                            _CellInfos(loColumn) = loCell
                        End If
                        loCells.Add(loCell)
                    Next
                    _Cells = New GridViewCellInfoCollection(loCells)
                    _CellsVersion = _ViewTemplate.ColumnsVersion
                End If
                Return _Cells
            End Get
        End Property

        Public Property IsCurrent As Boolean
            Get
                Return Grid() IsNot Nothing AndAlso Grid().CurrentRow Is Me
            End Get
            Set(value As Boolean)
                If value AndAlso Grid() IsNot Nothing Then Grid().CurrentRow = Me
            End Set
        End Property

        Public Property IsSelected As Boolean
            Get
                Return Grid() IsNot Nothing AndAlso Grid().IsRowSelected(Me)
            End Get
            Set(value As Boolean)
                If Grid() IsNot Nothing Then Grid().SetRowSelected(Me, value)
            End Set
        End Property

        ''' <summary>The element type that shows the row.</summary>
        Public Overridable ReadOnly Property RowElementType As Type
            Get
                Return GetType(GridDataRowElement)
            End Get
        End Property

        ''' <summary>The height the row is shown with in poTableElement.</summary>
        Public Function GetActualHeight(poTableElement As GridTableElement) As Integer
            If Height > 0 Then Return Height
            Dim loGrid As RadGridView = Grid()
            If loGrid Is Nothing Then Return poTableElement.RowHeight
            Return loGrid.MeasureRowHeight(Me)
        End Function

        ''' <summary>Shows the row's values again.</summary>
        Public Sub InvalidateRow()
            If Grid() IsNot Nothing Then Grid().RefreshView()
        End Sub

        Friend Function Grid() As RadGridView
            Return If(_ViewTemplate.MasterTemplate Is Nothing, Nothing, _ViewTemplate.MasterTemplate.Owner)
        End Function

#Region "Values"
        Friend Function GetValue(poColumn As GridViewColumn) As Object
            Dim loProperty As PropertyDescriptor = BoundProperty(poColumn)
            If loProperty IsNot Nothing Then
                Dim loValue As Object = loProperty.GetValue(_DataBoundItem)
                Return If(loValue Is DBNull.Value, Nothing, loValue)
            End If
            Dim loStored As Object = Nothing
            _Values.TryGetValue(poColumn, loStored)
            Return loStored
        End Function

        ''' <summary>Converts poValue to the bound property's type (else the column's DataType) and stores it.</summary>
        Friend Sub SetValue(poColumn As GridViewColumn, poValue As Object)
            Dim loProperty As PropertyDescriptor = BoundProperty(poColumn)
            If loProperty IsNot Nothing Then
                Dim loValue As Object = ConvertValue(poValue, loProperty.PropertyType)
                If loValue Is Nothing AndAlso TypeOf _DataBoundItem Is DataRowView Then loValue = DBNull.Value
                loProperty.SetValue(_DataBoundItem, loValue)
            Else
                Dim loColumn As GridViewDataColumn = TryCast(poColumn, GridViewDataColumn)
                _Values(poColumn) = ConvertValue(poValue, If(loColumn Is Nothing, Nothing, loColumn.DataType))
            End If
        End Sub

        Private Function BoundProperty(poColumn As GridViewColumn) As PropertyDescriptor
            If _DataBoundItem Is Nothing OrElse Grid() Is Nothing Then Return Nothing
            Return Grid().FindBoundProperty(poColumn)
        End Function

        Friend Sub ClearValues()
            _Values.Clear()
        End Sub
#End Region
    End Class

    Public Class GridViewDataRowInfo
        Inherits GridViewRowInfo

        Public Sub New(poViewTemplate As GridViewTemplate)
            MyBase.New(poViewTemplate)
        End Sub

        Friend Sub New(poViewTemplate As GridViewTemplate, poDataBoundItem As Object)
            MyBase.New(poViewTemplate, poDataBoundItem)
        End Sub
    End Class

    ''' <summary>A data row of a template that has child templates.</summary>
    Public Class GridViewHierarchyRowInfo
        Inherits GridViewDataRowInfo

        Friend Sub New(poViewTemplate As GridViewTemplate, poDataBoundItem As Object)
            MyBase.New(poViewTemplate, poDataBoundItem)
        End Sub
    End Class

    ''' <summary>
    ''' The row where a new record is typed (shown above the data rows). Its values become an item of the data
    ''' source (or a data row) when the user leaves it or presses Enter after changing a cell.
    ''' </summary>
    Public Class GridViewNewRowInfo
        Inherits GridViewRowInfo

        Public Sub New(poViewTemplate As GridViewTemplate)
            MyBase.New(poViewTemplate)
        End Sub

        ''' <summary>A cell was changed by the user since the row was last added or cancelled.</summary>
        Friend Property IsModified As Boolean
        ''' <summary>DefaultValuesNeeded was raised for the row being typed.</summary>
        Friend Property IsInitialized As Boolean
        ''' <summary>Set (by reflection from R_FrontEnd) so that Enter moves to the row just added.</summary>
        Friend Property MoveToLastRow As Boolean

        Public Overrides ReadOnly Property RowElementType As Type
            Get
                Return GetType(GridNewRowElement)
            End Get
        End Property

        ''' <summary>Drops what was typed into the row (closing its editor first).</summary>
        Public Sub CancelAddNewRow()
            Dim loGrid As RadGridView = Grid()
            If loGrid IsNot Nothing AndAlso loGrid.CurrentRow Is Me Then loGrid.CancelEdit()
            Reset()
            InvalidateRow()
        End Sub

        Friend Sub Reset()
            ClearValues()
            IsModified = False
            IsInitialized = False
            Tag = Nothing
            For Each loCell As GridViewCellInfo In Cells
                loCell.Tag = Nothing
            Next
        End Sub
    End Class

    Public Class GridViewSummaryRowInfo
        Inherits GridViewRowInfo

        Public Sub New(poViewTemplate As GridViewTemplate)
            MyBase.New(poViewTemplate)
        End Sub

        Public Overrides ReadOnly Property RowElementType As Type
            Get
                Return GetType(GridSummaryRowElement)
            End Get
        End Property
    End Class

    ''' <summary>One cell: its row and column, its value, and a read-only flag of its own.</summary>
    Public Class GridViewCellInfo
        Private ReadOnly _Row As GridViewRowInfo
        Private ReadOnly _Column As GridViewColumn

        Friend Sub New(poRow As GridViewRowInfo, poColumn As GridViewColumn)
            _Row = poRow
            _Column = poColumn
        End Sub

        Public ReadOnly Property RowInfo As GridViewRowInfo
            Get
                Return _Row
            End Get
        End Property

        Public ReadOnly Property ColumnInfo As GridViewColumn
            Get
                Return _Column
            End Get
        End Property

        ''' <summary>Setting writes the bound item's property (converted to its type) and shows the row again.</summary>
        Public Property Value As Object
            Get
                Return _Row.GetValue(_Column)
            End Get
            Set(value As Object)
                _Row.SetValue(_Column, value)
                _Row.InvalidateRow()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
        Public Property Tag As Object

        ''' <summary>Makes the cell current and opens its editor.</summary>
        Public Function BeginEdit() As Boolean
            Dim loGrid As RadGridView = _Row.Grid()
            If loGrid Is Nothing Then Return False
            loGrid.CurrentRow = _Row
            loGrid.CurrentColumn = _Column
            Return loGrid.CurrentRow Is _Row AndAlso loGrid.BeginEdit()
        End Function
    End Class

    ''' <summary>The cells of a row in column order, by position, name or column.</summary>
    Public Class GridViewCellInfoCollection
        Inherits ReadOnlyCollection(Of GridViewCellInfo)

        Friend Sub New(poCells As IList(Of GridViewCellInfo))
            MyBase.New(poCells)
        End Sub

        Default Public Overloads ReadOnly Property Item(pcName As String) As GridViewCellInfo
            Get
                Return Me.FirstOrDefault(Function(x) String.Equals(x.ColumnInfo.Name, pcName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Default Public Overloads ReadOnly Property Item(poColumn As GridViewColumn) As GridViewCellInfo
            Get
                Return Me.FirstOrDefault(Function(x) x.ColumnInfo Is poColumn)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The rows of a template. A bound grid fills it from its data source; an unbound grid takes rows through Add.
    ''' CollectionChanged reports additions, removals, moves and resets.
    ''' </summary>
    Public Class GridViewRowCollection
        Inherits Collection(Of GridViewRowInfo)

        Private ReadOnly _Owner As GridViewTemplate

        Public Event CollectionChanged As NotifyCollectionChangedEventHandler

        Public Sub New(poOwner As GridViewTemplate)
            _Owner = poOwner
        End Sub

        ''' <summary>Adds an unbound data row with poValues in column order.</summary>
        Public Overloads Function Add(ParamArray poValues As Object()) As GridViewRowInfo
            Dim loRow As New GridViewDataRowInfo(_Owner)
            Dim loColumns As GridViewColumnCollection = _Owner.Columns
            For liIndex As Integer = 0 To Math.Min(poValues.Length, loColumns.Count) - 1
                loRow.SetValue(loColumns(liIndex), poValues(liIndex))
            Next
            MyBase.Add(loRow)
            Return loRow
        End Function

        Public Sub Move(piOldIndex As Integer, piNewIndex As Integer)
            Dim loRow As GridViewRowInfo = Me(piOldIndex)
            Items.RemoveAt(piOldIndex)
            piNewIndex = Math.Max(0, Math.Min(piNewIndex, Count))
            Items.Insert(piNewIndex, loRow)
            Changed(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Move, New Object() {loRow}, New Object() {loRow}, piNewIndex, piOldIndex))
        End Sub

        ''' <summary>Replaces all rows at once (a bound grid after its data changed).</summary>
        Friend Sub ResetRows(poRows As IEnumerable(Of GridViewRowInfo))
            Items.Clear()
            For Each loRow As GridViewRowInfo In poRows
                Items.Add(loRow)
            Next
            Changed(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridViewRowInfo)
            MyBase.InsertItem(index, item)
            Changed(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Add, New Object() {item}, Nothing, index))
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim loRow As GridViewRowInfo = Me(index)
            MyBase.RemoveItem(index)
            Changed(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Remove, Nothing, New Object() {loRow}, -1, index))
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
        End Sub

        Private Sub Changed(e As NotifyCollectionChangedEventArgs)
            Dim loGrid As RadGridView = If(_Owner.MasterTemplate Is Nothing, Nothing, _Owner.MasterTemplate.Owner)
            If loGrid IsNot Nothing AndAlso _Owner Is loGrid.MasterTemplate Then loGrid.OnRowsChanged(e)
            RaiseEvent CollectionChanged(Me, e)
        End Sub
    End Class

    ''' <summary>The selected rows, in the order they were selected.</summary>
    Public Class GridViewSelectedRowsCollection
        Inherits ReadOnlyCollection(Of GridViewRowInfo)

        Friend Sub New(poRows As IList(Of GridViewRowInfo))
            MyBase.New(poRows)
        End Sub
    End Class

    ''' <summary>The data rows the grid shows, in display order.</summary>
    Public Class GridViewChildRowCollection
        Inherits ReadOnlyCollection(Of GridViewRowInfo)

        Friend Sub New(poRows As IList(Of GridViewRowInfo))
            MyBase.New(poRows)
        End Sub
    End Class

End Namespace
