' Stand-in for the grid control of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): a RadControl that binds to a data source (BindingSource, IList of DTOs,
' DataTable) or holds its own rows, paints the rows that fit through its elements, edits cells in place and
' raises its events in the order a user's action causes them.
Imports System.ComponentModel
Imports System.Globalization
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI.Localization

Namespace Telerik.WinControls.UI

    Public Enum RadGridViewEnterKeyMode
        None
        EnterMovesToNextCell
        EnterMovesToNextRow
    End Enum

    Public Enum RadGridViewNewRowEnterKeyMode
        None
        EnterMovesToNextCell
        EnterMovesToLastAddedRow
    End Enum

    Public Enum RadGridViewBeginEditMode
        BeginEditOnKeystroke
        BeginEditOnKeystrokeOrF2
        BeginEditOnF2
        BeginEditProgrammatically
    End Enum

    Public Enum GridViewClipboardPasteMode
        Disable
        Enable
        EnableWithNotifications
    End Enum

    ''' <summary>
    ''' The grid. The current row follows the BindingSource's position (both ways). Leaving a row validates it
    ''' (RowValidating, then the new row is added when it was changed: UserAddingRow, UserAddedRow, then
    ''' RowValidated), then CurrentRowChanging and CurrentRowChanged. An edit raises EditorRequired and
    ''' CellBeginEdit (DefaultValuesNeeded on the new row's first edit) and ends with CellValidating,
    ''' CellValueChanged (when the value changed) and CellEndEdit. Cell values of bound rows are the bound
    ''' items' properties.
    ''' </summary>
    Public Class RadGridView
        Inherits RadControl

        Friend Const IndicatorWidth As Integer = 20

#Region "Fields"
        Private ReadOnly _MasterTemplate As MasterGridViewTemplate
        Private ReadOnly _MasterView As GridViewInfo
        Private ReadOnly _GridViewElement As RadGridViewElement
        Private ReadOnly _EditManager As GridViewEditManager
        Private ReadOnly _Navigator As GridNavigator
        Private ReadOnly _DragDropService As RadGridViewDragDropService
        Private ReadOnly _Relations As New GridViewRelationCollection()
        Private ReadOnly _Selected As New List(Of GridViewRowInfo)
        Private ReadOnly _VScroll As New VScrollBar() With {.Visible = False}
        Private ReadOnly _HScroll As New HScrollBar() With {.Visible = False}
        Private ReadOnly _HookedControls As New List(Of Control)
        Private _Behavior As IGridBehavior
        Private _CurrentRow As GridViewRowInfo
        Private _CurrentColumn As GridViewColumn
        Private _ActiveEditor As IInputEditor
        Private _EditRow As GridViewRowInfo
        Private _EditColumn As GridViewColumn
        Private _EditOldValue As Object
        ' Binding
        Private _DataList As IList
        Private _BindingSource As BindingSource
        Private _BindingList As IBindingList
        Private _Properties As PropertyDescriptorCollection
        Private ReadOnly _GeneratedColumns As New HashSet(Of GridViewColumn)
        ' State flags
        Private _UpdateCount As Integer
        Private _InRefresh As Boolean
        Private _RefreshPending As Boolean
        Private _RebuildingRows As Boolean
        Private _Committing As Boolean
        Private _Deleting As Boolean
        Private _SyncingPosition As Boolean
        Private _SyncingScroll As Boolean
        Private _ChangeDepth As Integer
        Private _NewRowFixPending As Boolean
        Private _TableBounds As Rectangle
        Private _MouseDownCell As GridDataCellElement
        Private _HoverCell As GridDataCellElement
        Private _SelectionAnchor As GridViewRowInfo
#End Region

        Public Sub New()
            _MasterTemplate = New MasterGridViewTemplate(Me)
            _MasterView = New GridViewInfo(_MasterTemplate)
            _GridViewElement = New RadGridViewElement()
            _GridViewElement._Grid = Me
            _GridViewElement.TableElement._Grid = Me
            _EditManager = New GridViewEditManager(_GridViewElement)
            _Navigator = New GridNavigator(Me)
            _DragDropService = New RadGridViewDragDropService(Me)
            GridBehavior = New BaseGridBehavior()
            RootElement.Children.Add(_GridViewElement)
            Controls.Add(_VScroll)
            Controls.Add(_HScroll)
            AddHandler _VScroll.ValueChanged, Sub(s, e) If Not _SyncingScroll Then TableElement.VScrollBar.Value = _VScroll.Value
            AddHandler _HScroll.ValueChanged, Sub(s, e) If Not _SyncingScroll Then TableElement.HScrollBar.Value = _HScroll.Value
            AddHandler TableElement.VScrollBar.ValueChanged, AddressOf Scroll_ValueChanged
            AddHandler TableElement.HScrollBar.ValueChanged, AddressOf Scroll_ValueChanged
            BackColor = SystemColors.Window
        End Sub

#Region "Events"
        Public Event CellBeginEdit As EventHandler(Of GridViewCellCancelEventArgs)
        Public Event CellEndEdit As EventHandler(Of GridViewCellEventArgs)
        Public Event CellClick As EventHandler(Of GridViewCellEventArgs)
        Public Event CellDoubleClick As EventHandler(Of GridViewCellEventArgs)
        Public Event CellValueChanged As EventHandler(Of GridViewCellEventArgs)
        Public Event CellValidating As EventHandler(Of CellValidatingEventArgs)
        Public Event CellFormatting As EventHandler(Of CellFormattingEventArgs)
        Public Event ViewCellFormatting As EventHandler(Of CellFormattingEventArgs)
        Public Event RowFormatting As EventHandler(Of RowFormattingEventArgs)
        Public Event ViewRowFormatting As EventHandler(Of RowFormattingEventArgs)
        Public Event RowValidating As EventHandler(Of RowValidatingEventArgs)
        Public Event RowValidated As EventHandler(Of RowValidatedEventArgs)
        Public Event CurrentRowChanging As EventHandler(Of CurrentRowChangingEventArgs)
        Public Event CurrentRowChanged As EventHandler(Of CurrentRowChangedEventArgs)
        Public Event UserAddingRow As EventHandler(Of GridViewRowCancelEventArgs)
        Public Event UserAddedRow As EventHandler(Of GridViewRowEventArgs)
        Public Event UserDeletingRow As EventHandler(Of GridViewRowCancelEventArgs)
        Public Event UserDeletedRow As EventHandler(Of GridViewRowEventArgs)
        Public Event DefaultValuesNeeded As EventHandler(Of GridViewRowEventArgs)
        Public Event DataBindingComplete As EventHandler(Of GridViewBindingCompleteEventArgs)
        Public Event DataError As EventHandler(Of GridViewDataErrorEventArgs)
        Public Event EditorRequired As EventHandler(Of EditorRequiredEventArgs)
        ''' <summary>Declared for handlers; this grid has no filtering or grouping of its own, so they are not raised.</summary>
        Public Event FilterChanging As EventHandler(Of GridViewCollectionChangingEventArgs)
        Public Event FilterChanged As EventHandler(Of GridViewCollectionChangedEventArgs)
        Public Event GroupByChanged As EventHandler(Of GridViewCollectionChangedEventArgs)
        Public Event HyperlinkOpening As EventHandler(Of HyperlinkOpeningEventArgs)
        Public Event ContextMenuOpening As EventHandler(Of ContextMenuOpeningEventArgs)
        Public Event ToolTipTextNeeded As EventHandler(Of ToolTipTextNeededEventArgs)
        Public Event Pasting As EventHandler(Of GridViewClipboardEventArgs)
        ''' <summary>The active editor's value changed (while typing).</summary>
        Public Event ValueChanged As EventHandler
#End Region

#Region "Model properties"
        Public ReadOnly Property MasterTemplate As MasterGridViewTemplate
            Get
                Return _MasterTemplate
            End Get
        End Property

        Public ReadOnly Property MasterView As GridViewInfo
            Get
                Return _MasterView
            End Get
        End Property

        Public ReadOnly Property Columns As GridViewColumnCollection
            Get
                Return _MasterTemplate.Columns
            End Get
        End Property

        Public ReadOnly Property Rows As GridViewRowCollection
            Get
                Return _MasterTemplate.Rows
            End Get
        End Property

        Public ReadOnly Property Relations As GridViewRelationCollection
            Get
                Return _Relations
            End Get
        End Property

        ''' <summary>The data rows in the order shown.</summary>
        Public ReadOnly Property ChildRows As GridViewChildRowCollection
            Get
                Return New GridViewChildRowCollection(Rows.ToList())
            End Get
        End Property

        Public ReadOnly Property SelectedRows As GridViewSelectedRowsCollection
            Get
                Return New GridViewSelectedRowsCollection(_Selected.ToList())
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return Columns.Count
            End Get
        End Property

        Public Property DataSource As Object
            Get
                Return _MasterTemplate.DataSource
            End Get
            Set(value As Object)
                _MasterTemplate.DataSource = value
            End Set
        End Property

        Public Property AutoGenerateColumns As Boolean
            Get
                Return _MasterTemplate.AutoGenerateColumns
            End Get
            Set(value As Boolean)
                _MasterTemplate.AutoGenerateColumns = value
            End Set
        End Property

        Public Property AllowAddNewRow As Boolean
            Get
                Return _MasterTemplate.AllowAddNewRow
            End Get
            Set(value As Boolean)
                _MasterTemplate.AllowAddNewRow = value
            End Set
        End Property

        Public Property AllowEditRow As Boolean
            Get
                Return _MasterTemplate.AllowEditRow
            End Get
            Set(value As Boolean)
                _MasterTemplate.AllowEditRow = value
            End Set
        End Property

        Public Property AllowDeleteRow As Boolean
            Get
                Return _MasterTemplate.AllowDeleteRow
            End Get
            Set(value As Boolean)
                _MasterTemplate.AllowDeleteRow = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _MasterTemplate.ReadOnly
            End Get
            Set(value As Boolean)
                _MasterTemplate.ReadOnly = value
            End Set
        End Property

        Public Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return _MasterTemplate.AutoSizeColumnsMode
            End Get
            Set(value As GridViewAutoSizeColumnsMode)
                _MasterTemplate.AutoSizeColumnsMode = value
            End Set
        End Property

        Public Property EnableGrouping As Boolean
            Get
                Return _MasterTemplate.EnableGrouping
            End Get
            Set(value As Boolean)
                _MasterTemplate.EnableGrouping = value
            End Set
        End Property

        Public Property ShowFilteringRow As Boolean
            Get
                Return _MasterTemplate.ShowFilteringRow
            End Get
            Set(value As Boolean)
                _MasterTemplate.ShowFilteringRow = value
            End Set
        End Property

        ''' <summary>Kept as set: there is no sorting, filtering, grouping or group panel here.</summary>
        Public Property ShowGroupPanel As Boolean
        Public Property ShowGroupedColumns As Boolean
        Public Property EnableFiltering As Boolean
        Public Property EnableSorting As Boolean = True
        Public Property EnableCustomSorting As Boolean
        Public Property EnableCustomGrouping As Boolean
        ''' <summary>A data row may be dragged to another position.</summary>
        Public Property AllowRowReorder As Boolean
        Public Property EnableFastScrolling As Boolean
        Public Property ClipboardPasteMode As GridViewClipboardPasteMode = GridViewClipboardPasteMode.Enable
        Public Property BeginEditMode As RadGridViewBeginEditMode = RadGridViewBeginEditMode.BeginEditOnKeystrokeOrF2
        Public Property EnterKeyMode As RadGridViewEnterKeyMode = RadGridViewEnterKeyMode.None
        Public Property NewRowEnterKeyMode As RadGridViewNewRowEnterKeyMode = RadGridViewNewRowEnterKeyMode.None
        Public Property MultiSelect As Boolean

        Private _AutoSizeRows As Boolean
        Private _EnableAlternatingRowColor As Boolean

        ''' <summary>Rows grow to the wrapped text of their WrapText columns.</summary>
        Public Property AutoSizeRows As Boolean
            Get
                Return _AutoSizeRows
            End Get
            Set(value As Boolean)
                _AutoSizeRows = value
                RefreshView()
            End Set
        End Property

        Public Property EnableAlternatingRowColor As Boolean
            Get
                Return _EnableAlternatingRowColor
            End Get
            Set(value As Boolean)
                _EnableAlternatingRowColor = value
                RefreshView()
            End Set
        End Property

        Public ReadOnly Property IsDesignMode As Boolean
            Get
                Return DesignMode
            End Get
        End Property
#End Region

#Region "Parts"
        Public ReadOnly Property GridViewElement As RadGridViewElement
            Get
                Return _GridViewElement
            End Get
        End Property

        Public ReadOnly Property TableElement As GridTableElement
            Get
                Return _GridViewElement.TableElement
            End Get
        End Property

        Public ReadOnly Property GridNavigator As GridNavigator
            Get
                Return _Navigator
            End Get
        End Property

        ''' <summary>Setting a behaviour connects it to the grid.</summary>
        Public Property GridBehavior As IGridBehavior
            Get
                Return _Behavior
            End Get
            Set(value As IGridBehavior)
                _Behavior = value
                If value IsNot Nothing Then value.Initialize(_GridViewElement)
            End Set
        End Property

        Friend ReadOnly Property EditManager As GridViewEditManager
            Get
                Return _EditManager
            End Get
        End Property

        Friend ReadOnly Property DragDropService As RadGridViewDragDropService
            Get
                Return _DragDropService
            End Get
        End Property
#End Region

#Region "Current cell and selection"
        ''' <summary>Setting moves the current row as a user would: the row being left is validated first.</summary>
        Public Property CurrentRow As GridViewRowInfo
            Get
                Return _CurrentRow
            End Get
            Set(value As GridViewRowInfo)
                SelectCell(value, _CurrentColumn, Keys.None)
            End Set
        End Property

        ''' <summary>Setting ends an open edit and opens it again in the new column.</summary>
        Public Property CurrentColumn As GridViewColumn
            Get
                Return _CurrentColumn
            End Get
            Set(value As GridViewColumn)
                If value Is _CurrentColumn Then Return
                Dim llWasEditing As Boolean = IsInEditMode
                If llWasEditing AndAlso Not EndEdit() Then Return
                _CurrentColumn = value
                ScrollToColumn(value)
                RefreshView()
                If llWasEditing Then BeginEdit()
            End Set
        End Property

        ''' <summary>The element of the current cell (Nothing while there is none).</summary>
        Public ReadOnly Property CurrentCell As GridDataCellElement
            Get
                If _CurrentRow Is Nothing OrElse _CurrentColumn Is Nothing Then Return Nothing
                If TableElement.GetRowElement(_CurrentRow) Is Nothing Then ScrollToRow(_CurrentRow)
                Return GetCellElement(_CurrentRow, _CurrentColumn)
            End Get
        End Property

        ''' <summary>
        ''' Makes poRow (validating the row being left) and poColumn current; with MultiSelect, Control adds
        ''' or removes the row from the selection and Shift selects the range from the last clicked row.
        ''' </summary>
        Friend Function SelectCell(poRow As GridViewRowInfo, poColumn As GridViewColumn, peModifiers As Keys) As Boolean
            Dim loPrevious As List(Of GridViewRowInfo) = _Selected.ToList()
            If poRow IsNot _CurrentRow AndAlso Not SetCurrentRowCore(poRow, True) Then Return False
            If poColumn IsNot Nothing AndAlso poColumn IsNot _CurrentColumn Then
                If IsInEditMode AndAlso Not EndEdit() Then Return False
                _CurrentColumn = poColumn
                ScrollToColumn(poColumn)
            End If
            If MultiSelect AndAlso poRow IsNot Nothing AndAlso Not TypeOf poRow Is GridViewNewRowInfo Then
                If (peModifiers And Keys.Control) = Keys.Control Then
                    _Selected.Clear()
                    _Selected.AddRange(loPrevious)
                    If Not _Selected.Remove(poRow) Then _Selected.Add(poRow)
                    _SelectionAnchor = poRow
                ElseIf (peModifiers And Keys.Shift) = Keys.Shift AndAlso _SelectionAnchor IsNot Nothing AndAlso Rows.Contains(_SelectionAnchor) Then
                    Dim liFrom As Integer = Math.Min(_SelectionAnchor.Index, poRow.Index), liTo As Integer = Math.Max(_SelectionAnchor.Index, poRow.Index)
                    _Selected.Clear()
                    For liIndex As Integer = liFrom To liTo
                        _Selected.Add(Rows(liIndex))
                    Next
                Else
                    _SelectionAnchor = poRow
                End If
            End If
            RefreshView()
            Return True
        End Function

        ''' <summary>
        ''' Moves the current row. With plValidate the row being left is validated (and the new row added) first;
        ''' changes caused by the data source do not validate.
        ''' </summary>
        Friend Function SetCurrentRowCore(poRow As GridViewRowInfo, plValidate As Boolean) As Boolean
            If poRow Is _CurrentRow Then Return True
            If IsInEditMode AndAlso Not EndEdit() AndAlso plValidate Then Return False
            If IsInEditMode Then CancelEdit()
            _ChangeDepth += 1
            Try
                Dim loOld As GridViewRowInfo = _CurrentRow
                If plValidate AndAlso loOld IsNot Nothing AndAlso IsRowAlive(loOld) Then
                    If Not ValidateRow(loOld, Nothing) OrElse _CurrentRow IsNot loOld Then Return _CurrentRow Is poRow
                End If
                Dim loChanging As New CurrentRowChangingEventArgs(loOld, poRow)
                RaiseEvent CurrentRowChanging(Me, loChanging)
                If loChanging.Cancel AndAlso loOld IsNot Nothing AndAlso IsRowAlive(loOld) Then Return False
                _CurrentRow = poRow
                If _CurrentColumn Is Nothing OrElse Not Columns.Contains(TryCast(_CurrentColumn, GridViewDataColumn)) Then
                    _CurrentColumn = Columns.FirstOrDefault(Function(x) x.IsVisible)
                End If
                _Selected.Clear()
                If poRow IsNot Nothing AndAlso Not TypeOf poRow Is GridViewNewRowInfo Then _Selected.Add(poRow)
                SyncPosition()
                If poRow IsNot Nothing Then ScrollToRow(poRow)
                RefreshView()
                RaiseEvent CurrentRowChanged(Me, New CurrentRowChangedEventArgs(loOld, poRow))
                Return True
            Finally
                _ChangeDepth -= 1
                If _ChangeDepth = 0 AndAlso _NewRowFixPending Then
                    _NewRowFixPending = False
                    FixHiddenNewRow()
                End If
            End Try
        End Function

        ''' <summary>RowValidating; the new row, when changed, is added (poAdded); then RowValidated. False when refused.</summary>
        Private Function ValidateRow(poRow As GridViewRowInfo, ByRef poAdded As GridViewRowInfo) As Boolean
            Dim loValidating As New RowValidatingEventArgs(poRow)
            RaiseEvent RowValidating(Me, loValidating)
            If loValidating.Cancel Then Return False
            Dim loNewRow As GridViewNewRowInfo = TryCast(poRow, GridViewNewRowInfo)
            If loNewRow IsNot Nothing AndAlso loNewRow.IsModified Then
                poAdded = CommitNewRow()
                If poAdded Is Nothing Then Return False
            End If
            RaiseEvent RowValidated(Me, New RowValidatedEventArgs(poRow))
            Return True
        End Function

        Friend Function IsRowSelected(poRow As GridViewRowInfo) As Boolean
            Return _Selected.Contains(poRow)
        End Function

        Friend Sub SetRowSelected(poRow As GridViewRowInfo, plSelected As Boolean)
            If plSelected Then
                If Not MultiSelect Then _Selected.Clear()
                If Not _Selected.Contains(poRow) Then _Selected.Add(poRow)
            Else
                _Selected.Remove(poRow)
            End If
            RefreshView()
        End Sub

        Public Sub ClearSelection()
            _Selected.Clear()
            RefreshView()
        End Sub

        Private Function IsRowAlive(poRow As GridViewRowInfo) As Boolean
            Return Rows.Contains(poRow) OrElse (poRow Is _MasterView.TableAddNewRow AndAlso ShowsNewRow)
        End Function

        ''' <summary>The new row is shown (and may be typed into).</summary>
        Friend ReadOnly Property ShowsNewRow As Boolean
            Get
                Return AllowAddNewRow AndAlso Not [ReadOnly] AndAlso Columns.Count > 0
            End Get
        End Property

        ''' <summary>Moves off the new row once it is no longer shown.</summary>
        Private Sub FixHiddenNewRow()
            If TypeOf _CurrentRow Is GridViewNewRowInfo AndAlso Not ShowsNewRow Then SetCurrentRowCore(Rows.FirstOrDefault(), False)
        End Sub
#End Region

#Region "Data binding"
        ''' <summary>Connects to the master template's DataSource and shows its rows.</summary>
        Friend Sub Bind()
            If IsInEditMode Then CancelEdit()
            If _BindingList IsNot Nothing Then RemoveHandler _BindingList.ListChanged, AddressOf List_ListChanged
            If _BindingSource IsNot Nothing Then RemoveHandler _BindingSource.CurrentChanged, AddressOf BindingSource_CurrentChanged
            Dim loSource As Object = _MasterTemplate.DataSource
            _BindingSource = TryCast(loSource, BindingSource)
            _DataList = If(loSource Is Nothing, Nothing, TryCast(ListBindingHelper.GetList(loSource), IList))
            _BindingList = TryCast(_DataList, IBindingList)
            If _BindingList IsNot Nothing Then AddHandler _BindingList.ListChanged, AddressOf List_ListChanged
            If _BindingSource IsNot Nothing Then AddHandler _BindingSource.CurrentChanged, AddressOf BindingSource_CurrentChanged
            If _DataList Is Nothing Then
                _Properties = Nothing
                Rows.ResetRows(New GridViewRowInfo() {})
            End If
            ResetData()
        End Sub

        ''' <summary>Reads the item properties, generates missing columns, rebuilds the rows and raises DataBindingComplete.</summary>
        Private Sub ResetData()
            If IsInEditMode Then CancelEdit()
            Dim loOldItem As Object = If(_CurrentRow Is Nothing, Nothing, _CurrentRow.DataBoundItem)
            If _DataList Is Nothing Then
                SetCurrentRowCore(Nothing, False)
                RefreshView()
                Return
            End If
            _UpdateCount += 1
            Try
                _Properties = ListBindingHelper.GetListItemProperties(_DataList)
                If AutoGenerateColumns Then GenerateColumns()
                For Each loColumn As GridViewDataColumn In Columns
                    Dim loProperty As PropertyDescriptor = FindBoundProperty(loColumn)
                    If loProperty IsNot Nothing Then loColumn.DataType = loProperty.PropertyType
                Next
                RebuildRows(False)
            Finally
                _UpdateCount -= 1
            End Try
            Dim loTarget As GridViewRowInfo = Nothing
            If _BindingSource IsNot Nothing AndAlso _BindingSource.Position >= 0 AndAlso _BindingSource.Position < _BindingSource.Count Then loTarget = RowForItem(_BindingSource.Current)
            If loTarget Is Nothing AndAlso loOldItem IsNot Nothing Then loTarget = RowForItem(loOldItem)
            If loTarget Is Nothing Then loTarget = Rows.FirstOrDefault()
            If loTarget Is Nothing AndAlso TypeOf _CurrentRow Is GridViewNewRowInfo AndAlso ShowsNewRow Then loTarget = _CurrentRow
            If loTarget IsNot _CurrentRow Then SetCurrentRowCore(loTarget, False) Else RefreshView()
            RaiseEvent DataBindingComplete(Me, New GridViewBindingCompleteEventArgs())
        End Sub

        ''' <summary>
        ''' A column for each simple item property no column shows; columns this grid generated for other properties
        ''' go. Columns added by code or the designer stay (with their header texts, widths and WrapText).
        ''' </summary>
        Private Sub GenerateColumns()
            For Each loColumn As GridViewDataColumn In Columns.Where(Function(x) _GeneratedColumns.Contains(x) AndAlso FindBoundProperty(x) Is Nothing).ToList()
                Columns.Remove(loColumn)
                _GeneratedColumns.Remove(loColumn)
            Next
            For Each loProperty As PropertyDescriptor In _Properties
                Dim loType As Type = If(Nullable.GetUnderlyingType(loProperty.PropertyType), loProperty.PropertyType)
                Dim llSimple As Boolean = loType.IsPrimitive OrElse loType.IsEnum OrElse loType Is GetType(String) OrElse loType Is GetType(Decimal) OrElse
                                          loType Is GetType(DateTime) OrElse loType Is GetType(Guid) OrElse GetType(Image).IsAssignableFrom(loType)
                If Not llSimple OrElse Columns.Any(Function(x) String.Equals(x.FieldName, loProperty.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
                Dim loColumn As GridViewDataColumn
                If loType Is GetType(Boolean) Then
                    loColumn = New GridViewCheckBoxColumn()
                ElseIf loType Is GetType(DateTime) Then
                    loColumn = New GridViewDateTimeColumn()
                ElseIf GetType(Image).IsAssignableFrom(loType) Then
                    loColumn = New GridViewImageColumn()
                ElseIf loType Is GetType(Decimal) OrElse loType Is GetType(Double) OrElse loType Is GetType(Single) Then
                    loColumn = New GridViewDecimalColumn()
                ElseIf loType.IsPrimitive AndAlso loType IsNot GetType(Char) Then
                    loColumn = New GridViewDecimalColumn() With {.DecimalPlaces = 0}
                Else
                    loColumn = New GridViewTextBoxColumn()
                End If
                loColumn.Name = loProperty.Name
                loColumn.FieldName = loProperty.Name
                loColumn.HeaderText = loProperty.DisplayName
                loColumn.ReadOnly = loProperty.IsReadOnly
                loColumn.IsAutoGenerated = True
                _GeneratedColumns.Add(loColumn)
                Columns.Add(loColumn)
            Next
        End Sub

        ''' <summary>The item property a column of the master template shows; Nothing for an unbound column.</summary>
        Friend Function FindBoundProperty(poColumn As GridViewColumn) As PropertyDescriptor
            If _Properties Is Nothing OrElse poColumn Is Nothing OrElse String.IsNullOrEmpty(poColumn.FieldName) OrElse poColumn.OwnerTemplate IsNot _MasterTemplate Then Return Nothing
            Return _Properties.Find(poColumn.FieldName, True)
        End Function

        ''' <summary>
        ''' One row per item of the data source, keeping the row objects of items that stay. A current row that
        ''' went away is replaced by the row at its position (or the new row, with plFixCurrent).
        ''' </summary>
        Private Sub RebuildRows(plFixCurrent As Boolean)
            Dim liOldIndex As Integer = Rows.IndexOf(_CurrentRow)
            If _DataList IsNot Nothing Then
                Dim loExisting As New Dictionary(Of Object, GridViewRowInfo)(ReferenceComparer.Instance)
                For Each loRow As GridViewRowInfo In Rows
                    If loRow.DataBoundItem IsNot Nothing Then loExisting(loRow.DataBoundItem) = loRow
                Next
                Dim llHierarchy As Boolean = _MasterTemplate.Templates.Count > 0
                Dim loRows As New List(Of GridViewRowInfo)
                For Each loItem As Object In _DataList
                    Dim loRow As GridViewRowInfo = Nothing
                    If loItem Is Nothing OrElse Not loExisting.TryGetValue(loItem, loRow) Then
                        loRow = If(llHierarchy, New GridViewHierarchyRowInfo(_MasterTemplate, loItem), New GridViewDataRowInfo(_MasterTemplate, loItem))
                    End If
                    loRows.Add(loRow)
                Next
                _RebuildingRows = True
                Try
                    Rows.ResetRows(loRows)
                Finally
                    _RebuildingRows = False
                End Try
            End If
            _Selected.RemoveAll(Function(x) Not Rows.Contains(x))
            If plFixCurrent AndAlso _CurrentRow IsNot Nothing AndAlso Not IsRowAlive(_CurrentRow) Then
                Dim loNext As GridViewRowInfo = If(Rows.Count > 0, Rows(Math.Max(0, Math.Min(liOldIndex, Rows.Count - 1))),
                                                   If(ShowsNewRow, _MasterView.TableAddNewRow, Nothing))
                SetCurrentRowCore(loNext, False)
            Else
                RefreshView()
            End If
        End Sub

        Private Function RowForItem(poItem As Object) As GridViewRowInfo
            If poItem Is Nothing Then Return Nothing
            Return Rows.FirstOrDefault(Function(x) x.DataBoundItem Is poItem)
        End Function

        Private Sub List_ListChanged(sender As Object, e As ListChangedEventArgs)
            Select Case e.ListChangedType
                Case ListChangedType.Reset, ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorChanged, ListChangedType.PropertyDescriptorDeleted
                    ResetData()
                Case ListChangedType.ItemChanged
                    RefreshView()
                Case ListChangedType.ItemAdded
                    RebuildRows(True)
                    ' An item added to the source by code becomes the current row.
                    If Not _Committing AndAlso e.NewIndex >= 0 AndAlso e.NewIndex < _DataList.Count Then SetCurrentRowCore(RowForItem(_DataList(e.NewIndex)), False)
                Case Else
                    RebuildRows(True)
            End Select
        End Sub

        Private Sub BindingSource_CurrentChanged(sender As Object, e As EventArgs)
            If _Committing OrElse _Deleting OrElse _SyncingPosition OrElse _BindingSource.Position < 0 OrElse _BindingSource.Position >= _BindingSource.Count Then Return
            Dim loRow As GridViewRowInfo = RowForItem(_BindingSource.Current)
            If loRow IsNot Nothing AndAlso loRow IsNot _CurrentRow Then SetCurrentRowCore(loRow, False)
        End Sub

        ''' <summary>Puts the binding source's position on the current row's item.</summary>
        Private Sub SyncPosition()
            If _BindingSource Is Nothing OrElse _CurrentRow Is Nothing OrElse _CurrentRow.DataBoundItem Is Nothing Then Return
            Dim liIndex As Integer = _BindingSource.IndexOf(_CurrentRow.DataBoundItem)
            If liIndex < 0 OrElse liIndex = _BindingSource.Position Then Return
            _SyncingPosition = True
            Try
                _BindingSource.Position = liIndex
            Finally
                _SyncingPosition = False
            End Try
        End Sub

        ''' <summary>Unbound rows were added, removed, moved or cleared.</summary>
        Friend Sub OnRowsChanged(e As NotifyCollectionChangedEventArgs)
            If _RebuildingRows Then Return
            _Selected.RemoveAll(Function(x) Not Rows.Contains(x))
            If _CurrentRow IsNot Nothing AndAlso Not IsRowAlive(_CurrentRow) Then
                Dim liIndex As Integer = Math.Max(0, Math.Min(e.OldStartingIndex, Rows.Count - 1))
                SetCurrentRowCore(If(Rows.Count > 0, Rows(liIndex), Nothing), False)
            ElseIf _CurrentRow Is Nothing AndAlso Rows.Count > 0 AndAlso e.Action = NotifyCollectionChangedAction.Add Then
                SetCurrentRowCore(Rows(0), False)
            Else
                RefreshView()
            End If
        End Sub

        ''' <summary>Columns, editing rights or the template's look changed.</summary>
        Friend Sub OnTemplateChanged()
            If _CurrentColumn IsNot Nothing AndAlso Not Columns.Contains(TryCast(_CurrentColumn, GridViewDataColumn)) Then
                If IsInEditMode Then CancelEdit()
                _CurrentColumn = Columns.FirstOrDefault(Function(x) x.IsVisible)
            End If
            If _ChangeDepth > 0 Then _NewRowFixPending = True Else FixHiddenNewRow()
            RefreshView()
        End Sub

        Friend Sub OnColumnChanged(poColumn As GridViewColumn, e As RadPropertyChangedEventArgs)
            If e IsNot Nothing Then
                For Each loRow As GridRowElement In TableElement.VisualRows
                    For Each loCell As GridDataCellElement In loRow.Children.OfType(Of GridDataCellElement)()
                        If loCell.ColumnInfo Is poColumn Then loCell.DoColumnPropertyChanged(e)
                    Next
                Next
            End If
            RefreshView()
        End Sub

        ''' <summary>Moves a data row to piTarget (an index before the move), in the data source when bound.</summary>
        Friend Sub MoveRow(poRow As GridViewRowInfo, piTarget As Integer)
            Dim liFrom As Integer = poRow.Index
            If liFrom < 0 Then Return
            If piTarget > liFrom Then piTarget -= 1
            If piTarget = liFrom Then Return
            If IsInEditMode AndAlso Not EndEdit() Then Return
            If _DataList Is Nothing Then
                Rows.Move(liFrom, piTarget)
            Else
                _DataList.RemoveAt(liFrom)
                _DataList.Insert(piTarget, poRow.DataBoundItem)
                If _BindingList Is Nothing Then RebuildRows(False)
                SetCurrentRowCore(RowForItem(poRow.DataBoundItem), False)
            End If
        End Sub
#End Region

#Region "Adding and deleting rows"
        ''' <summary>
        ''' Adds the new row's values: UserAddingRow (may cancel), a new item in the data source (or an unbound
        ''' data row), then UserAddedRow with that row. Returns the added row, Nothing when refused or failed.
        ''' </summary>
        Private Function CommitNewRow() As GridViewRowInfo
            Dim loNewRow As GridViewNewRowInfo = _MasterView.TableAddNewRow
            Dim loAdding As New GridViewRowCancelEventArgs(New GridViewRowInfo() {loNewRow})
            RaiseEvent UserAddingRow(Me, loAdding)
            If loAdding.Cancel Then Return Nothing
            Dim loAdded As GridViewRowInfo
            _Committing = True
            Try
                If _DataList IsNot Nothing Then
                    Dim loItem As Object = AddItem(loNewRow)
                    If _BindingList Is Nothing Then RebuildRows(False)
                    loAdded = RowForItem(loItem)
                Else
                    loAdded = New GridViewDataRowInfo(_MasterTemplate)
                End If
                For Each loColumn As GridViewDataColumn In Columns
                    If FindBoundProperty(loColumn) Is Nothing Then loAdded.SetValue(loColumn, loNewRow.GetValue(loColumn))
                Next
                If _DataList Is Nothing Then Rows.Add(loAdded)
            Catch ex As Exception
                RaiseDataError(ex, loNewRow, Nothing)
                Return Nothing
            Finally
                _Committing = False
            End Try
            loNewRow.Reset()
            RefreshView()
            RaiseEvent UserAddedRow(Me, New GridViewRowEventArgs(loAdded))
            Return loAdded
        End Function

        ''' <summary>A new item of the source's item type with the new row's values of the bound columns.</summary>
        Private Function AddItem(poNewRow As GridViewNewRowInfo) As Object
            Dim llAddNew As Boolean = _BindingList IsNot Nothing AndAlso _BindingList.AllowNew
            Dim loItem As Object = If(llAddNew, _BindingList.AddNew(), Activator.CreateInstance(ListBindingHelper.GetListItemType(_DataList)))
            Try
                For Each loColumn As GridViewDataColumn In Columns
                    Dim loProperty As PropertyDescriptor = FindBoundProperty(loColumn)
                    If loProperty Is Nothing OrElse loProperty.IsReadOnly Then Continue For
                    Dim loValue As Object = GridData.ConvertValue(poNewRow.GetValue(loColumn), loProperty.PropertyType)
                    If loValue Is Nothing AndAlso TypeOf loItem Is DataRowView Then loValue = DBNull.Value
                    If loValue IsNot Nothing OrElse Not loProperty.PropertyType.IsValueType Then loProperty.SetValue(loItem, loValue)
                Next
            Catch
                If llAddNew AndAlso TypeOf _DataList Is ICancelAddNew Then DirectCast(_DataList, ICancelAddNew).CancelNew(_DataList.IndexOf(loItem))
                Throw
            End Try
            If llAddNew Then
                If TypeOf loItem Is IEditableObject Then DirectCast(loItem, IEditableObject).EndEdit()
                If TypeOf _DataList Is ICancelAddNew Then DirectCast(_DataList, ICancelAddNew).EndNew(_DataList.IndexOf(loItem))
            Else
                _DataList.Add(loItem)
            End If
            Return loItem
        End Function

        ''' <summary>Enter on the new row: validates and adds it, then moves to the added row when asked to.</summary>
        Friend Sub AddNewRowFromKeyboard()
            Dim loNewRow As GridViewNewRowInfo = TryCast(_CurrentRow, GridViewNewRowInfo)
            If loNewRow Is Nothing OrElse (IsInEditMode AndAlso Not EndEdit()) Then Return
            Dim loAdded As GridViewRowInfo = Nothing
            If Not ValidateRow(loNewRow, loAdded) Then Return
            If loAdded IsNot Nothing AndAlso (loNewRow.MoveToLastRow OrElse NewRowEnterKeyMode = RadGridViewNewRowEnterKeyMode.EnterMovesToLastAddedRow) Then
                loNewRow.MoveToLastRow = False
                SetCurrentRowCore(loAdded, False)
            Else
                _Navigator.SelectFirstColumn()
            End If
        End Sub

        ''' <summary>Deletes the selected rows (else the current one), as the Delete key does.</summary>
        Friend Function DeleteSelectedRows() As Boolean
            If [ReadOnly] OrElse Not AllowDeleteRow OrElse IsInEditMode Then Return False
            Dim loRows As List(Of GridViewRowInfo) = _Selected.Where(Function(x) Rows.Contains(x)).ToList()
            If loRows.Count = 0 AndAlso _CurrentRow IsNot Nothing AndAlso Rows.Contains(_CurrentRow) Then loRows.Add(_CurrentRow)
            If loRows.Count = 0 Then Return False
            Dim loDeleting As New GridViewRowCancelEventArgs(loRows.ToArray())
            RaiseEvent UserDeletingRow(Me, loDeleting)
            If loDeleting.Cancel Then Return True
            _Deleting = True
            Try
                For Each loRow As GridViewRowInfo In loRows
                    If _DataList Is Nothing Then
                        Rows.Remove(loRow)
                    ElseIf TypeOf loRow.DataBoundItem Is DataRowView Then
                        DirectCast(loRow.DataBoundItem, DataRowView).Delete()
                    Else
                        _DataList.Remove(loRow.DataBoundItem)
                    End If
                Next
            Catch ex As Exception
                RaiseDataError(ex, loRows(0), Nothing)
            Finally
                _Deleting = False
            End Try
            If _DataList IsNot Nothing AndAlso _BindingList Is Nothing Then RebuildRows(True)
            SyncPosition()
            RaiseEvent UserDeletedRow(Me, New GridViewRowEventArgs(loRows(0)))
            Return True
        End Function

        Private Sub RaiseDataError(poException As Exception, poRow As GridViewRowInfo, poColumn As GridViewColumn)
            Dim loArgs As New GridViewDataErrorEventArgs(poException, poRow, poColumn)
            RaiseEvent DataError(Me, loArgs)
            If loArgs.ThrowException Then Throw poException
        End Sub

        Friend Sub DispatchRowValidating(poSender As Object, e As RowValidatingEventArgs)
            RaiseEvent RowValidating(poSender, e)
        End Sub

        Friend Sub DispatchRowValidated(poSender As Object, e As RowValidatedEventArgs)
            RaiseEvent RowValidated(poSender, e)
        End Sub
#End Region

#Region "Editing"
        Public ReadOnly Property ActiveEditor As IInputEditor
            Get
                Return _ActiveEditor
            End Get
        End Property

        Public ReadOnly Property IsInEditMode As Boolean
            Get
                Return _ActiveEditor IsNot Nothing
            End Get
        End Property

        Private Function CanEditCell(poRow As GridViewRowInfo, poColumn As GridViewColumn) As Boolean
            If [ReadOnly] OrElse poRow Is Nothing OrElse poColumn Is Nothing OrElse poColumn.ReadOnly Then Return False
            If TypeOf poRow Is GridViewNewRowInfo Then
                If Not ShowsNewRow Then Return False
            ElseIf Not AllowEditRow OrElse Not Rows.Contains(poRow) Then
                Return False
            End If
            Dim loCell As GridViewCellInfo = poRow.Cells(poColumn)
            Return loCell Is Nothing OrElse Not loCell.ReadOnly
        End Function

        ''' <summary>
        ''' Opens an editor on the current cell: EditorRequired (a handler may supply the editor), CellBeginEdit
        ''' (may cancel), DefaultValuesNeeded on the new row's first edit; the editor then shows the cell's value.
        ''' </summary>
        Public Function BeginEdit() As Boolean
            If IsInEditMode Then Return True
            Dim loRow As GridViewRowInfo = _CurrentRow, loColumn As GridViewColumn = _CurrentColumn
            If Not CanEditCell(loRow, loColumn) Then Return False
            Dim loDataColumn As GridViewDataColumn = TryCast(loColumn, GridViewDataColumn)
            Dim loRequired As New EditorRequiredEventArgs(If(loDataColumn Is Nothing, Nothing, loDataColumn.GetDefaultEditorType()))
            RaiseEvent EditorRequired(_EditManager, loRequired)
            Dim loEditor As IInputEditor = loRequired.Editor
            If loEditor Is Nothing AndAlso loRequired.EditorType IsNot Nothing Then loEditor = TryCast(Activator.CreateInstance(loRequired.EditorType), IInputEditor)
            If loEditor Is Nothing Then Return False
            Dim loBegin As New GridViewCellCancelEventArgs(loRow, loColumn, loEditor)
            RaiseEvent CellBeginEdit(Me, loBegin)
            If loBegin.Cancel OrElse IsInEditMode OrElse _CurrentRow IsNot loRow OrElse _CurrentColumn IsNot loColumn Then Return False
            Dim loNewRow As GridViewNewRowInfo = TryCast(loRow, GridViewNewRowInfo)
            If loNewRow IsNot Nothing AndAlso Not loNewRow.IsInitialized Then
                loNewRow.IsInitialized = True
                RaiseEvent DefaultValuesNeeded(Me, New GridViewRowEventArgs(loRow))
            End If
            ScrollToRow(loRow)
            _ActiveEditor = loEditor
            _EditRow = loRow
            _EditColumn = loColumn
            _EditOldValue = loRow.GetValue(loColumn)
            loEditor.Initialize(GetCellElement(loRow, loColumn), _EditOldValue)
            loEditor.BeginEdit()
            AddHandler loEditor.ValueChanged, AddressOf Editor_ValueChanged
            AttachEditor()
            Dim loTarget As Control = EditorFocusControl()
            If loTarget IsNot Nothing Then loTarget.Focus()
            Return True
        End Function

        ''' <summary>
        ''' Commits the editor: CellValidating (may cancel and keep the editor open), the value into the cell,
        ''' CellValueChanged when it changed, CellEndEdit. False while the editor stays open.
        ''' </summary>
        Public Function EndEdit() As Boolean
            Dim loEditor As IInputEditor = _ActiveEditor
            If loEditor Is Nothing Then Return True
            Dim loRow As GridViewRowInfo = _EditRow, loColumn As GridViewColumn = _EditColumn
            Dim loValidating As New CellValidatingEventArgs(loRow, loColumn, loEditor.Value, _EditOldValue, loEditor)
            RaiseEvent CellValidating(Me, loValidating)
            If loValidating.Cancel OrElse _ActiveEditor IsNot loEditor Then Return _ActiveEditor Is Nothing
            loEditor.EndEdit()
            Dim loValue As Object = loEditor.Value
            CloseEditor()
            If Not GridData.ValuesEqual(loRow.GetValue(loColumn), loValue) Then
                Try
                    loRow.SetValue(loColumn, loValue)
                Catch ex As Exception
                    RaiseDataError(If(ex.InnerException, ex), loRow, loColumn)
                End Try
            End If
            If Not GridData.ValuesEqual(_EditOldValue, loRow.GetValue(loColumn)) Then
                If TypeOf loRow Is GridViewNewRowInfo Then DirectCast(loRow, GridViewNewRowInfo).IsModified = True
                RaiseEvent CellValueChanged(Me, New GridViewCellEventArgs(loRow, loColumn, Nothing))
            End If
            RaiseEvent CellEndEdit(Me, New GridViewCellEventArgs(loRow, loColumn, Nothing))
            RefreshView()
            Return True
        End Function

        ''' <summary>Closes the editor without keeping its value (raises CellEndEdit).</summary>
        Public Function CancelEdit() As Boolean
            Dim loEditor As IInputEditor = _ActiveEditor
            If loEditor Is Nothing Then Return False
            Dim loRow As GridViewRowInfo = _EditRow, loColumn As GridViewColumn = _EditColumn
            loEditor.CancelEdit()
            CloseEditor()
            RaiseEvent CellEndEdit(Me, New GridViewCellEventArgs(loRow, loColumn, Nothing))
            RefreshView()
            Return True
        End Function

        Private Sub CloseEditor()
            Dim loEditor As IInputEditor = _ActiveEditor
            Dim llHadFocus As Boolean = ContainsFocus
            RemoveHandler loEditor.ValueChanged, AddressOf Editor_ValueChanged
            UnhookEditorControls()
            _ActiveEditor = Nothing
            _EditRow = Nothing
            _EditColumn = Nothing
            Dim loElement As RadElement = loEditor.EditorElement
            If loElement IsNot Nothing AndAlso loElement.Parent IsNot Nothing Then loElement.Parent.Children.Remove(loElement)
            If llHadFocus AndAlso CanFocus Then Focus()
        End Sub

        Private Sub Editor_ValueChanged(sender As Object, e As EventArgs)
            RaiseEvent ValueChanged(sender, e)
        End Sub

        ''' <summary>Puts the editor's element into the edited cell's element and hooks the keys of its controls.</summary>
        Private Sub AttachEditor()
            If _ActiveEditor Is Nothing Then Return
            Dim loElement As RadElement = _ActiveEditor.EditorElement
            Dim loCell As GridDataCellElement = GetCellElement(_EditRow, _EditColumn)
            If loElement Is Nothing OrElse loCell Is Nothing Then Return
            Dim loEditor As BaseInputEditor = TryCast(_ActiveEditor, BaseInputEditor)
            If loEditor IsNot Nothing Then loEditor.SetOwnerElement(loCell)
            If loElement.Parent IsNot loCell Then loCell.Children.Add(loElement)
            ElementTree.PerformLayout()
            For Each loControl As Control In EditorControls()
                If _HookedControls.Contains(loControl) Then Continue For
                _HookedControls.Add(loControl)
                AddHandler loControl.PreviewKeyDown, AddressOf EditorControl_PreviewKeyDown
                AddHandler loControl.KeyDown, AddressOf EditorControl_KeyDown
                AddHandler loControl.KeyUp, AddressOf EditorControl_KeyUp
            Next
        End Sub

        Private Sub UnhookEditorControls()
            For Each loControl As Control In _HookedControls
                RemoveHandler loControl.PreviewKeyDown, AddressOf EditorControl_PreviewKeyDown
                RemoveHandler loControl.KeyDown, AddressOf EditorControl_KeyDown
                RemoveHandler loControl.KeyUp, AddressOf EditorControl_KeyUp
            Next
            _HookedControls.Clear()
        End Sub

        ''' <summary>The WinForms controls the editor's element hosts, with their child controls.</summary>
        Private Function EditorControls() As List(Of Control)
            Dim loResult As New List(Of Control)
            Dim loPending As New Stack(Of RadElement)
            If _ActiveEditor IsNot Nothing AndAlso _ActiveEditor.EditorElement IsNot Nothing Then loPending.Push(_ActiveEditor.EditorElement)
            Do While loPending.Count > 0
                Dim loElement As RadElement = loPending.Pop()
                Dim loHost As RadHostItem = TryCast(loElement, RadHostItem)
                If loHost IsNot Nothing AndAlso loHost.HostedControl IsNot Nothing Then AddControlTree(loHost.HostedControl, loResult)
                For Each loChild As RadElement In loElement.Children
                    loPending.Push(loChild)
                Next
            Loop
            Return loResult
        End Function

        Private Shared Sub AddControlTree(poControl As Control, poResult As List(Of Control))
            poResult.Add(poControl)
            For Each loChild As Control In poControl.Controls
                AddControlTree(loChild, poResult)
            Next
        End Sub

        ''' <summary>The editor's text box (else its first control) that takes the typing.</summary>
        Private Function EditorFocusControl() As Control
            Dim loControls As List(Of Control) = EditorControls()
            Return If(loControls.FirstOrDefault(Function(x) TypeOf x Is TextBoxBase), loControls.FirstOrDefault())
        End Function

        Private Sub EditorControl_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
            Select Case e.KeyCode
                Case Keys.Tab, Keys.Enter, Keys.Escape
                    e.IsInputKey = True
            End Select
        End Sub

        ''' <summary>The editor sees the key first; then Enter, Tab, Escape (and Up/Down of a text editor) go to the grid.</summary>
        Private Sub EditorControl_KeyDown(sender As Object, e As KeyEventArgs)
            Dim loEditor As BaseInputEditor = TryCast(_ActiveEditor, BaseInputEditor)
            If loEditor IsNot Nothing Then loEditor.OnKeyDown(e)
            If e.Handled OrElse _ActiveEditor Is Nothing OrElse _Behavior Is Nothing Then Return
            Select Case e.KeyCode
                Case Keys.Tab, Keys.Enter, Keys.Escape
                Case Keys.Up, Keys.Down
                    If Not TypeOf _ActiveEditor Is RadTextBoxEditor Then Return
                Case Else
                    Return
            End Select
            If _Behavior.ProcessKey(e) Then
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub EditorControl_KeyUp(sender As Object, e As KeyEventArgs)
            Dim loEditor As BaseInputEditor = TryCast(_ActiveEditor, BaseInputEditor)
            If loEditor IsNot Nothing Then loEditor.DoKeyUp(e)
        End Sub

        ''' <summary>A click on a check box cell: opens the editor, flips its value and commits.</summary>
        Friend Sub ToggleCheckBox()
            If Not BeginEdit() Then Return
            Dim loEditor As RadCheckBoxEditor = TryCast(_ActiveEditor, RadCheckBoxEditor)
            If loEditor IsNot Nothing Then loEditor.Value = Not (TypeOf loEditor.Value Is Boolean AndAlso CBool(loEditor.Value))
            EndEdit()
        End Sub

        ''' <summary>A value put into a cell by the user outside an editor (paste, clear): raises CellValueChanged.</summary>
        Private Sub SetCellValueByUser(poValue As Object)
            If Not CanEditCell(_CurrentRow, _CurrentColumn) Then Return
            Dim loOld As Object = _CurrentRow.GetValue(_CurrentColumn)
            Try
                _CurrentRow.SetValue(_CurrentColumn, poValue)
            Catch ex As Exception
                RaiseDataError(ex, _CurrentRow, _CurrentColumn)
                Return
            End Try
            If GridData.ValuesEqual(loOld, _CurrentRow.GetValue(_CurrentColumn)) Then Return
            If TypeOf _CurrentRow Is GridViewNewRowInfo Then DirectCast(_CurrentRow, GridViewNewRowInfo).IsModified = True
            RaiseEvent CellValueChanged(Me, New GridViewCellEventArgs(_CurrentRow, _CurrentColumn, Nothing))
            RefreshView()
        End Sub

        Friend Sub OpenHyperlink(poRow As GridViewRowInfo, poColumn As GridViewColumn, pcLink As String)
            Dim loArgs As New HyperlinkOpeningEventArgs(poRow, poColumn, pcLink)
            RaiseEvent HyperlinkOpening(Me, loArgs)
            If loArgs.Cancel OrElse String.IsNullOrEmpty(loArgs.Hyperlink) Then Return
            Try
                Process.Start(loArgs.Hyperlink)
            Catch ex As Exception
                RaiseDataError(ex, poRow, poColumn)
            End Try
        End Sub
#End Region

#Region "Clipboard and context menu"
        ''' <summary>Ctrl+C copies the current cell's text, Ctrl+X cuts it, Ctrl+V pastes (Pasting may cancel).</summary>
        Friend Function ProcessClipboardKey(peKey As Keys) As Boolean
            ' Only the current cell is copied, cut or pasted here, and pasted text goes whole into
            ' that one cell. The library's grid instead copies the selected cells or rows as
            ' tab-separated text and spreads pasted text that holds tabs and line breaks over
            ' several cells.
            Select Case peKey
                Case Keys.C
                    CopyCell()
                Case Keys.X
                    CopyCell()
                    SetCellValueByUser(Nothing)
                Case Keys.V
                    PasteCell()
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Sub CopyCell()
            Dim loCell As GridDataCellElement = CurrentCell
            If loCell IsNot Nothing AndAlso Not String.IsNullOrEmpty(loCell.Text) Then Clipboard.SetText(loCell.Text)
        End Sub

        Private Sub PasteCell()
            If ClipboardPasteMode = GridViewClipboardPasteMode.Disable OrElse Not Clipboard.ContainsText() Then Return
            Dim loArgs As New GridViewClipboardEventArgs()
            RaiseEvent Pasting(Me, loArgs)
            If Not loArgs.Cancel Then SetCellValueByUser(Clipboard.GetText())
        End Sub

        ''' <summary>The menu of a data cell: Copy, Cut, Paste, Clear Value, a separator, Delete Row; ContextMenuOpening may change it.</summary>
        Private Sub ShowContextMenu(poCell As GridDataCellElement, poLocation As Point)
            Dim loMenu As New RadDropDownMenu()
            Dim llEditable As Boolean = CanEditCell(_CurrentRow, _CurrentColumn)
            AddMenuItem(loMenu, RadGridLocalizationProvider.CopyMenuItem, True, AddressOf CopyCell)
            AddMenuItem(loMenu, RadGridLocalizationProvider.CutMenuItem, llEditable, Sub() ProcessClipboardKey(Keys.X))
            AddMenuItem(loMenu, RadGridLocalizationProvider.PasteMenuItem, llEditable AndAlso ClipboardPasteMode <> GridViewClipboardPasteMode.Disable, AddressOf PasteCell)
            AddMenuItem(loMenu, RadGridLocalizationProvider.ClearValueMenuItem, llEditable, Sub() SetCellValueByUser(Nothing))
            If AllowDeleteRow AndAlso Not [ReadOnly] AndAlso Rows.Contains(_CurrentRow) Then
                loMenu.Items.Add(New RadMenuSeparatorItem())
                AddMenuItem(loMenu, RadGridLocalizationProvider.DeleteRowMenuItem, True, Sub() DeleteSelectedRows())
            End If
            Dim loArgs As New ContextMenuOpeningEventArgs(loMenu)
            RaiseEvent ContextMenuOpening(Me, loArgs)
            If loArgs.Cancel OrElse loArgs.ContextMenu Is Nothing Then
                loMenu.Dispose()
                Return
            End If
            AddHandler loArgs.ContextMenu.VisibleChanged, Sub(s, e) If Not loArgs.ContextMenu.Visible Then loArgs.ContextMenu.BeginInvoke(New MethodInvoker(AddressOf loArgs.ContextMenu.Dispose))
            loArgs.ContextMenu.Show(Me, PointToScreen(poLocation))
        End Sub

        Private Shared Sub AddMenuItem(poMenu As RadDropDownMenu, pcTextId As String, plEnabled As Boolean, poAction As Action)
            Dim loItem As New RadMenuItem(RadGridLocalizationProvider.Text(pcTextId)) With {.Enabled = plEnabled}
            AddHandler loItem.Click, Sub(s, e) poAction()
            poMenu.Items.Add(loItem)
        End Sub
#End Region

#Region "View"
        Public Sub BeginUpdate()
            _UpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            EndUpdate(True)
        End Sub

        Public Sub EndUpdate(plPerformUpdate As Boolean)
            If _UpdateCount > 0 Then _UpdateCount -= 1
            If _UpdateCount = 0 AndAlso plPerformUpdate Then RefreshView()
        End Sub

        ''' <summary>Widens each visible column to its header and the longest text of its cells.</summary>
        Public Sub BestFitColumns()
            BeginUpdate()
            Try
                For Each loColumn As GridViewDataColumn In Columns.Where(Function(x) x.IsVisible)
                    Dim liWidth As Integer = TextRenderer.MeasureText(loColumn.HeaderText, Font).Width
                    For Each loRow As GridViewRowInfo In Rows
                        liWidth = Math.Max(liWidth, TextRenderer.MeasureText(loColumn.FormatValue(loRow.GetValue(loColumn)), Font).Width)
                    Next
                    loColumn.Width = liWidth + 12
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        ''' <summary>The height poRow is shown with: its own, else RowHeight, grown to wrapped text with AutoSizeRows.</summary>
        Friend Function MeasureRowHeight(poRow As GridViewRowInfo) As Integer
            If poRow.Height > 0 Then Return poRow.Height
            Dim liHeight As Integer = TableElement.RowHeight
            If Not AutoSizeRows Then Return liHeight
            For Each loColumn As GridViewDataColumn In Columns.Where(Function(x) x.IsVisible AndAlso x.WrapText)
                Dim lcText As String = loColumn.FormatValue(poRow.GetValue(loColumn))
                If lcText = "" Then Continue For
                Dim loSize As Size = TextRenderer.MeasureText(lcText, Font, New Size(Math.Max(10, ColumnWidth(loColumn) - 8), Integer.MaxValue), TextFormatFlags.WordBreak)
                liHeight = Math.Max(liHeight, loSize.Height + 8)
            Next
            Return liHeight
        End Function

        Private _ColumnWidths As New Dictionary(Of GridViewColumn, Integer)

        Private Function ColumnWidth(poColumn As GridViewColumn) As Integer
            Dim liWidth As Integer
            Return If(_ColumnWidths.TryGetValue(poColumn, liWidth), liWidth, poColumn.Width)
        End Function

        ''' <summary>The table was arranged at poBounds; a new size builds the rows again.</summary>
        Friend Sub OnTableArranged(poBounds As Rectangle)
            Dim llResized As Boolean = poBounds.Size <> _TableBounds.Size
            _TableBounds = poBounds
            If llResized Then
                If _InRefresh Then _RefreshPending = True Else RefreshView()
            End If
            PlaceScrollBars()
        End Sub

        Private Sub Scroll_ValueChanged(sender As Object, e As EventArgs)
            If _SyncingScroll Then Return
            If IsInEditMode Then EndEdit()
            RefreshView()
        End Sub

        ''' <summary>Scrolls so that poRow (a data row) is shown.</summary>
        Friend Sub ScrollToRow(poRow As GridViewRowInfo)
            Dim liIndex As Integer = Rows.IndexOf(poRow)
            If liIndex < 0 OrElse _TableBounds.IsEmpty Then Return
            Dim loScroll As RadScrollBarElement = TableElement.VScrollBar
            Dim liFirst As Integer = Math.Min(loScroll.Value, liIndex)
            Dim liAvailable As Integer = _TableBounds.Height - TableElement.RowHeight * If(ShowsNewRow, 2, 1) - If(_HScroll.Visible, _HScroll.Height, 0)
            Dim liUsed As Integer = 0
            For liRow As Integer = liIndex To liFirst Step -1
                liUsed += MeasureRowHeight(Rows(liRow))
                If liUsed > liAvailable AndAlso liRow < liIndex Then
                    liFirst = liRow + 1
                    Exit For
                End If
            Next
            If liFirst <> loScroll.Value Then
                _SyncingScroll = True
                loScroll.Value = liFirst
                _SyncingScroll = False
                RefreshView()
            End If
        End Sub

        Private Sub ScrollToColumn(poColumn As GridViewColumn)
            If Not _HScroll.Visible OrElse poColumn Is Nothing Then Return
            Dim liLeft As Integer = IndicatorWidth
            For Each loColumn As GridViewDataColumn In Columns.Where(Function(x) x.IsVisible)
                If loColumn Is poColumn Then Exit For
                liLeft += ColumnWidth(loColumn)
            Next
            Dim liVisible As Integer = _TableBounds.Width - If(_VScroll.Visible, _VScroll.Width, 0)
            Dim loScroll As RadScrollBarElement = TableElement.HScrollBar
            Dim liOffset As Integer = loScroll.Value
            If liLeft - IndicatorWidth < liOffset Then liOffset = liLeft - IndicatorWidth
            If liLeft + ColumnWidth(poColumn) > liOffset + liVisible Then liOffset = liLeft + ColumnWidth(poColumn) - liVisible
            If liOffset <> loScroll.Value Then
                _SyncingScroll = True
                loScroll.Value = Math.Max(0, liOffset)
                _SyncingScroll = False
            End If
        End Sub

        ''' <summary>
        ''' Builds the visible rows again: the header row, the new row (a prompt while it is not current), then
        ''' the data rows from VScrollBar.Value that fit; each cell gets its text and look, then CellFormatting /
        ''' ViewCellFormatting and, per row, RowFormatting / ViewRowFormatting are raised.
        ''' </summary>
        Friend Sub RefreshView()
            If _UpdateCount > 0 OrElse _InRefresh OrElse _GridViewElement Is Nothing Then Return
            _InRefresh = True
            Try
                Do
                    _RefreshPending = False
                    BuildRows()
                Loop While _RefreshPending
            Finally
                _InRefresh = False
            End Try
        End Sub

        Private Sub BuildRows()
            Dim loTable As GridTableElement = TableElement
            Dim loArea As Size = If(_TableBounds.IsEmpty, ClientSize, _TableBounds.Size)
            Dim liRowHeight As Integer = loTable.RowHeight
            Dim loColumns As List(Of GridViewDataColumn) = Columns.Where(Function(x) x.IsVisible).ToList()
            Dim loRows As List(Of GridViewRowInfo) = Rows.ToList()
            Dim llNewRow As Boolean = ShowsNewRow
            Dim liTop As Integer = liRowHeight * If(llNewRow, 2, 1)
            ' Vertical scroll bar: needed when the rows do not fit from the first one.
            Dim liFirst As Integer = Math.Max(0, Math.Min(loTable.VScrollBar.Value, loRows.Count - 1))
            Dim liNeeded As Integer = 0
            For liIndex As Integer = liFirst To loRows.Count - 1
                liNeeded += MeasureRowHeight(loRows(liIndex))
                If liNeeded > loArea.Height - liTop Then Exit For
            Next
            Dim llVScroll As Boolean = liFirst > 0 OrElse liNeeded > loArea.Height - liTop
            Dim liWidth As Integer = Math.Max(0, loArea.Width - If(llVScroll, SystemInformation.VerticalScrollBarWidth, 0))
            ' Column widths: as set, or shared out over the width (Fill).
            _ColumnWidths = New Dictionary(Of GridViewColumn, Integer)
            Dim liTotal As Integer = loColumns.Sum(Function(x) x.Width)
            Dim liFill As Integer = liWidth - IndicatorWidth
            For Each loColumn As GridViewDataColumn In loColumns
                _ColumnWidths(loColumn) = If(AutoSizeColumnsMode = GridViewAutoSizeColumnsMode.Fill AndAlso liTotal > 0 AndAlso liFill > 0,
                                             Math.Max(10, CInt(CLng(loColumn.Width) * liFill \ liTotal)), loColumn.Width)
            Next
            Dim liContent As Integer = IndicatorWidth + _ColumnWidths.Values.Sum()
            Dim llHScroll As Boolean = liContent > liWidth + 1
            Dim liHeight As Integer = loArea.Height - If(llHScroll, SystemInformation.HorizontalScrollBarHeight, 0)
            Dim liOffset As Integer = If(llHScroll, Math.Max(0, Math.Min(loTable.HScrollBar.Value, liContent - liWidth)), 0)
            ' Rows
            Dim loElements As New List(Of GridRowElement)
            Dim loHeader As New GridTableHeaderRowElement()
            SetupRow(loHeader, Nothing, 0, liRowHeight, liWidth)
            Dim loCorner As New GridTableHeaderCellElement(Nothing, loHeader) With {.Slot = New Rectangle(0, 0, IndicatorWidth, liRowHeight)}
            ApplyLook(loCorner, SystemColors.Control, SystemColors.ControlDark)
            loHeader.Children.Add(loCorner)
            Dim liX As Integer = IndicatorWidth - liOffset
            For Each loColumn As GridViewDataColumn In loColumns
                Dim loCell As New GridHeaderCellElement(loColumn, loHeader) With {.Slot = New Rectangle(liX, 0, _ColumnWidths(loColumn), liRowHeight), .Text = loColumn.HeaderText}
                ApplyLook(loCell, SystemColors.Control, SystemColors.ControlDark)
                loHeader.Children.Add(loCell)
                liX += _ColumnWidths(loColumn)
            Next
            For Each loCell As GridCellElement In loHeader.Children.OfType(Of GridCellElement)().ToList()
                RaiseEvent ViewCellFormatting(Me, New CellFormattingEventArgs(loCell))
            Next
            loElements.Add(loHeader)
            Dim liY As Integer = liRowHeight
            If llNewRow Then
                Dim loNewRow As GridViewNewRowInfo = _MasterView.TableAddNewRow
                Dim loElement As New GridNewRowElement()
                SetupRow(loElement, loNewRow, liY, liRowHeight, liWidth)
                If _CurrentRow Is loNewRow Then
                    AddCells(loElement, loColumns, liOffset, liRowHeight, -1)
                Else
                    loElement.Text = _MasterTemplate.NewRowText
                    loElement.TextAlignment = ContentAlignment.MiddleCenter
                    loElement.ForeColor = SystemColors.GrayText
                End If
                loElements.Add(loElement)
                liY += liRowHeight
            End If
            Dim liShown As Integer = 0
            For liIndex As Integer = liFirst To loRows.Count - 1
                If liY >= liHeight Then Exit For
                Dim loRow As GridViewRowInfo = loRows(liIndex)
                Dim liRowH As Integer = MeasureRowHeight(loRow)
                Dim loElement As GridRowElement = If(TypeOf loRow Is GridViewSummaryRowInfo, New GridSummaryRowElement(), CType(New GridDataRowElement(), GridRowElement))
                SetupRow(loElement, loRow, liY, liRowH, liWidth)
                AddCells(loElement, loColumns, liOffset, liRowH, liIndex)
                loElements.Add(loElement)
                liY += liRowH
                If liY <= liHeight Then liShown += 1
            Next
            For Each loElement As GridRowElement In loElements
                If loElement.RowInfo IsNot Nothing AndAlso Not TypeOf loElement Is GridNewRowElement Then RaiseEvent RowFormatting(Me, New RowFormattingEventArgs(loElement))
                RaiseEvent ViewRowFormatting(Me, New RowFormattingEventArgs(loElement))
            Next
            ' Show them
            loTable.VisualRows.Clear()
            loTable.Children.Clear()
            For Each loElement As GridRowElement In loElements
                loTable.VisualRows.Add(loElement)
                loTable.Children.Add(loElement)
            Next
            ConfigureScrollBars(llVScroll, llHScroll, loRows.Count, Math.Max(1, liShown), liContent, liWidth)
            AttachEditor()
            Invalidate()
        End Sub

        Private Sub SetupRow(poElement As GridRowElement, poRow As GridViewRowInfo, piY As Integer, piHeight As Integer, piWidth As Integer)
            poElement._RowInfo = poRow
            poElement._TableElement = TableElement
            poElement.Slot = New Rectangle(0, piY, piWidth, piHeight)
            poElement.BackColor = SystemColors.Window
            poElement.Padding = New Padding(IndicatorWidth, 0, 0, 0)
        End Sub

        Private Sub AddCells(poElement As GridRowElement, poColumns As List(Of GridViewDataColumn), piOffset As Integer, piHeight As Integer, piIndex As Integer)
            Dim loRow As GridViewRowInfo = poElement.RowInfo
            Dim loBack As Color = SystemColors.Window
            If loRow.IsSelected OrElse loRow.IsCurrent Then
                loBack = Color.FromArgb(214, 232, 251)
            ElseIf EnableAlternatingRowColor AndAlso piIndex Mod 2 = 1 Then
                loBack = Color.FromArgb(244, 244, 244)
            End If
            Dim liX As Integer = IndicatorWidth - piOffset
            For Each loColumn As GridViewDataColumn In poColumns
                Dim loCell As GridCellElement = CreateCellElement(loColumn, loRow, poElement)
                loCell.Slot = New Rectangle(liX, 0, _ColumnWidths(loColumn), piHeight)
                liX += _ColumnWidths(loColumn)
                ApplyLook(loCell, loBack, Color.FromArgb(218, 218, 218))
                loCell.TextWrap = loColumn.WrapText
                loCell.TextAlignment = loColumn.TextAlignment
                If TypeOf loColumn Is GridViewHyperlinkColumn Then loCell.ForeColor = Color.Blue
                If loRow.IsCurrent AndAlso loColumn Is _CurrentColumn Then loCell.BorderColor = Color.FromArgb(0, 120, 215)
                Dim loDataCell As GridDataCellElement = TryCast(loCell, GridDataCellElement)
                If loDataCell IsNot Nothing Then
                    Try
                        loDataCell.SetContent()
                    Catch ex As Exception
                        loDataCell.Text = ""
                    End Try
                End If
                RaiseEvent CellFormatting(Me, New CellFormattingEventArgs(loCell))
                RaiseEvent ViewCellFormatting(Me, New CellFormattingEventArgs(loCell))
                poElement.Children.Add(loCell)
            Next
        End Sub

        Private Shared Sub ApplyLook(poCell As GridCellElement, poBack As Color, poBorder As Color)
            poCell.BackColor = poBack
            poCell.DrawBorder = True
            poCell.BorderColor = poBorder
            poCell.Padding = New Padding(3, 0, 3, 0)
        End Sub

        ''' <summary>The column's cell type for the row (constructor (column, row)), else a plain data cell.</summary>
        Private Function CreateCellElement(poColumn As GridViewColumn, poRow As GridViewRowInfo, poRowElement As GridRowElement) As GridCellElement
            Dim loType As Type = poColumn.GetCellType(poRow)
            If loType IsNot Nothing AndAlso GetType(GridCellElement).IsAssignableFrom(loType) AndAlso loType IsNot GetType(GridDataCellElement) Then
                Try
                    Return DirectCast(Activator.CreateInstance(loType, New Object() {poColumn, poRowElement}), GridCellElement)
                Catch ex As MissingMethodException
                End Try
            End If
            Return New GridDataCellElement(poColumn, poRowElement)
        End Function

        Private Sub ConfigureScrollBars(plVertical As Boolean, plHorizontal As Boolean, piRows As Integer, piShown As Integer, piContent As Integer, piWidth As Integer)
            _SyncingScroll = True
            Try
                _VScroll.Visible = plVertical
                If plVertical Then
                    _VScroll.Minimum = 0
                    _VScroll.LargeChange = piShown
                    _VScroll.Maximum = Math.Max(0, piRows - 1)
                    _VScroll.Value = Math.Max(0, Math.Min(TableElement.VScrollBar.Value, Math.Max(0, piRows - piShown)))
                End If
                _HScroll.Visible = plHorizontal
                If plHorizontal Then
                    _HScroll.Minimum = 0
                    _HScroll.LargeChange = Math.Max(1, piWidth)
                    _HScroll.Maximum = Math.Max(0, piContent - 1)
                    _HScroll.Value = Math.Max(0, Math.Min(TableElement.HScrollBar.Value, Math.Max(0, piContent - piWidth)))
                End If
            Finally
                _SyncingScroll = False
            End Try
            PlaceScrollBars()
        End Sub

        Private Sub PlaceScrollBars()
            Dim loArea As Rectangle = If(_TableBounds.IsEmpty, ClientRectangle, _TableBounds)
            Dim liWidth As Integer = SystemInformation.VerticalScrollBarWidth, liHeight As Integer = SystemInformation.HorizontalScrollBarHeight
            _VScroll.Bounds = New Rectangle(loArea.Right - liWidth, loArea.Y, liWidth, loArea.Height - If(_HScroll.Visible, liHeight, 0))
            _HScroll.Bounds = New Rectangle(loArea.X, loArea.Bottom - liHeight, loArea.Width - If(_VScroll.Visible, liWidth, 0), liHeight)
        End Sub
#End Region

#Region "Hit testing"
        Friend Function RowElementAt(poPoint As Point) As GridRowElement
            Return TableElement.VisualRows.LastOrDefault(Function(x) x.Bounds.Contains(poPoint))
        End Function

        Friend Function DataCellElementAt(poPoint As Point) As GridDataCellElement
            Dim loRow As GridRowElement = RowElementAt(poPoint)
            If loRow Is Nothing Then Return Nothing
            Return loRow.Children.OfType(Of GridDataCellElement)().FirstOrDefault(Function(x) x.Bounds.Contains(poPoint))
        End Function

        Private Function GetCellElement(poRow As GridViewRowInfo, poColumn As GridViewColumn) As GridDataCellElement
            Dim loRow As GridRowElement = TableElement.GetRowElement(poRow)
            If loRow Is Nothing Then Return Nothing
            Return loRow.Children.OfType(Of GridDataCellElement)().FirstOrDefault(Function(x) x.ColumnInfo Is poColumn)
        End Function

        ''' <summary>The drag-and-drop target at poPoint: a data (or summary) row element, else the table.</summary>
        Public Overrides Function ElementFromPoint(poPoint As Point) As RadElement
            Dim loRow As GridRowElement = RowElementAt(poPoint)
            If loRow IsNot Nothing AndAlso loRow.RowInfo IsNot Nothing AndAlso Not TypeOf loRow Is GridNewRowElement Then Return loRow
            If TableElement.Bounds.Contains(poPoint) Then Return TableElement
            Return MyBase.ElementFromPoint(poPoint)
        End Function
#End Region

#Region "Keyboard and mouse"
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter, Keys.Tab, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.F2, Keys.Delete
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Raises KeyDown, then hands the key to GridBehavior; a Tab it does not take moves the focus on.</summary>
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse _Behavior Is Nothing Then Return
            If _Behavior.ProcessKey(e) Then
                e.Handled = True
            ElseIf e.KeyCode = Keys.Tab AndAlso Parent IsNot Nothing Then
                Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
            End If
        End Sub

        ''' <summary>A typed character opens the editor (BeginEditOnKeystroke modes) and goes into its text box.</summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse IsInEditMode OrElse Char.IsControl(e.KeyChar) Then Return
            If BeginEditMode <> RadGridViewBeginEditMode.BeginEditOnKeystroke AndAlso BeginEditMode <> RadGridViewBeginEditMode.BeginEditOnKeystrokeOrF2 Then Return
            If Not BeginEdit() Then Return
            Dim loBox As TextBoxBase = TryCast(EditorFocusControl(), TextBoxBase)
            If loBox IsNot Nothing AndAlso Not loBox.ReadOnly Then
                loBox.Text = e.KeyChar.ToString()
                loBox.SelectionStart = loBox.TextLength
            End If
            e.Handled = True
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If CanFocus AndAlso Not ContainsFocus Then Focus()
            _MouseDownCell = DataCellElementAt(e.Location)
            If _Behavior IsNot Nothing Then _Behavior.OnMouseDown(e)
        End Sub

        ''' <summary>Releasing the button on the pressed cell raises CellClick (left) or opens the context menu (right).</summary>
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim loDown As GridDataCellElement = _MouseDownCell
            _MouseDownCell = Nothing
            Dim loCell As GridDataCellElement = DataCellElementAt(e.Location)
            If loDown Is Nothing OrElse loCell Is Nothing OrElse loCell.RowInfo IsNot loDown.RowInfo OrElse loCell.ColumnInfo IsNot loDown.ColumnInfo Then Return
            If e.Button = MouseButtons.Left Then
                RaiseEvent CellClick(Me, New GridViewCellEventArgs(loCell.RowInfo, loCell.ColumnInfo, _ActiveEditor))
            ElseIf e.Button = MouseButtons.Right AndAlso SelectCell(loCell.RowInfo, loCell.ColumnInfo, Keys.None) Then
                ShowContextMenu(loCell, e.Location)
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim loCell As GridDataCellElement = DataCellElementAt(e.Location)
            If loCell IsNot Nothing AndAlso e.Button = MouseButtons.Left Then RaiseEvent CellDoubleClick(Me, New GridViewCellEventArgs(loCell.RowInfo, loCell.ColumnInfo, _ActiveEditor))
        End Sub

        ''' <summary>Entering another cell raises ToolTipTextNeeded (sender: the cell element); the text shows as its tip.</summary>
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim loCell As GridDataCellElement = DataCellElementAt(e.Location)
            If loCell IsNot _HoverCell Then
                _HoverCell = loCell
                If loCell IsNot Nothing Then
                    Dim loArgs As New ToolTipTextNeededEventArgs(If(loCell.RowInfo Is Nothing, "", loCell.RowInfo.ErrorText))
                    RaiseEvent ToolTipTextNeeded(loCell, loArgs)
                    loCell.ToolTipText = loArgs.ToolTipText
                End If
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not _VScroll.Visible Then Return
            TableElement.VScrollBar.Value = Math.Max(0, Math.Min(_VScroll.Maximum - _VScroll.LargeChange + 1, TableElement.VScrollBar.Value - Math.Sign(e.Delta) * 3))
        End Sub

        ''' <summary>Focus leaving the grid ends an open edit (its CellValidating may keep the editor open).</summary>
        Protected Overrides Sub OnLeave(e As EventArgs)
            MyBase.OnLeave(e)
            If IsInEditMode Then EndEdit()
        End Sub

        Public Overrides Sub EndInit()
            MyBase.EndInit()
            RefreshView()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                If _BindingList IsNot Nothing Then RemoveHandler _BindingList.ListChanged, AddressOf List_ListChanged
                If _BindingSource IsNot Nothing Then RemoveHandler _BindingSource.CurrentChanged, AddressOf BindingSource_CurrentChanged
            End If
            MyBase.Dispose(disposing)
        End Sub
#End Region

    End Class

End Namespace
