' Loads any list returned through the base grid's list request into an unbound grid. Columns are
' built by reflection from the list's element type, and each row is filled by position from that
' element's property values. R_RefreshGrid is the entry point: it clears the grid, fetches the
' list, builds columns and rows, restores the add, edit and delete permissions, then notifies the
' conductor grid and the mover. Rows can be reordered by drag and drop, and subscribers see the
' dragged row with its new neighbours and can cancel the drop. Errors from public entry points are
' collected in R_Exception and shown through the owning form instead of propagating.
Option Compare Text
Option Strict Off
Imports System.ComponentModel
Imports R_Common
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Data
Public Class R_RadGridUnbound
    Inherits R_RadGridViewBase


#Region "Events"
    ''' <summary>
    ''' Raised only by _SaveBatchClick, with the whole row collection, when at least one row exists;
    ''' R_AfterSaveBatch follows it.
    ''' </summary>
    Public Event R_ServiceSaveBatch(ByVal poGridRowCollection As GridViewRowCollection)
    Public Event R_AfterSaveBatch(ByVal poGridRowCollection As GridViewRowCollection)
    ''' <summary>
    ''' plCancel receives e.Handled by reference, so a handler that sets it to True marks the drop
    ''' as handled; the above or below row is Nothing at the top or bottom edge.
    ''' </summary>
    Public Event R_PreviewDragDrop(ByRef plCancel As Boolean, ByVal poCurrentData As GridViewDataRowInfo,
                                             ByVal poAboveData As GridViewDataRowInfo, ByVal poBelowData As GridViewDataRowInfo)
    ''' <summary>
    ''' Raised when the current row becomes a row whose exact type is GridViewDataRowInfo, with its
    ''' cells and the current grid mode.
    ''' </summary>
    Public Event R_Display(ByVal poGridCellCollection As GridViewCellInfoCollection, ByVal peGridMode As R_eGridMode)
    ''' <summary>
    ''' Raised only for Move changes of the row collection; the action reports ByDragDrop when the
    ''' sender is a GridViewRowCollection and ByMover otherwise.
    ''' </summary>
    Public Event R_RowsCollectionChanged(ByVal sender As Object, ByVal peMoveAction As R_eMoveAction)
#End Region

#Region "Variables"
    ''' <summary>
    ''' When set, its button state is refreshed at the end of every successful load.
    ''' </summary>
    Public _MoverUnbound As R_MoverUnbound = Nothing

    ''' <summary>
    ''' Working copies of the base's original permissions, reset on every load by
    ''' _DataAddedComplete.
    ''' </summary>
    Private _lAllowGridAdd As Boolean = False
    Private _lAllowGridEdit As Boolean = False
    Private _lAllowGridDelete As Boolean = False

#End Region

    ''' <summary>
    ''' Base class deklarasi 
    ''' </summary>
    Friend Overloads ReadOnly Property _CurrentRow As GridViewDataRowInfo
        Get
            ' A Nothing current row gives Nothing; a row of another type makes the cast throw.
            Return CType(MyBase.CurrentRow(), Telerik.WinControls.UI.GridViewDataRowInfo)
        End Get
    End Property

    ''' <summary>
    ''' A Nothing entity leaves the grid unchanged, and culture is applied only after a load that
    ''' did not throw.
    ''' </summary>
    Public Overrides Sub R_RefreshGrid(ByVal poEntity As Object)
        Dim loEx As New R_Exception

        Try
            If poEntity IsNot Nothing Then
                _RefreshGrid(poEntity)
                _setCulture()

            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If
    End Sub

    Protected Friend Overrides Sub R_SaveBatchClick()
        Dim loEx As New R_Exception

        Try
            _SaveBatchClick()
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If
    End Sub

#Region "Methode"
    ''' <summary>
    ''' Rebuilds the layout as well as the data, so one grid can show different element types from
    ''' one load to the next.
    ''' </summary>
    Private Sub _RefreshGrid(ByVal poEntity As Object)
        Dim loResult As Object = Nothing

        Columns.Clear()
        Rows.Clear()

        _RaiseServiceGetListRecord(poEntity, loResult)

        ' Stops the load with the EFC043 message when the list request left no result.
        If loResult Is Nothing Then
            Throw New Exception(R_ExternalException.R_GetClassError("EFC043", "", "", "").ErrDescp)
        End If

        ' Columns must exist before the loop below, because only properties with a matching column
        ' name supply row values.
        _createColumn(loResult)

        For Each loTempResult As Object In CType(loResult, IEnumerable)

            Dim lotype As Type = loTempResult.GetType
            Dim lopropertyinfo As PropertyDescriptorCollection = TypeDescriptor.GetProperties(lotype)
            Dim loSetData As New List(Of String)

            For Each lopropertyDesc As System.ComponentModel.PropertyDescriptor In lopropertyinfo
                ' Properties whose type got no column are skipped. Example: an element with Name
                ' (String), Id (Int64) and Amount (Decimal) gives columns Name and Amount and row
                ' values in that same order.
                If lopropertyDesc.Name <> "ExtensionData" AndAlso Columns.Any(Function(x) x.Name = lopropertyDesc.Name) Then
                    Dim loValue As String = ""

                    loValue = lopropertyDesc.Name

                    Dim loTemp As Object = lopropertyDesc.GetValue(loTempResult)

                    ' loSetData holds strings, so with Option Strict Off each value is converted
                    ' to its String form here.
                    loSetData.Add(loTemp)

                End If
            Next
            ' Values are added by position, so each one lands in the column at the same index.
            ' Properties without a column add no value, so this holds while both property lists
            ' keep the same order.
            Rows.Add(loSetData.ToArray)

        Next
        ' Permissions are restored only after all rows are in.
        _DataAddedComplete()

        ' With no rows, the current row is cleared and any pending new row is cancelled so the
        ' grid is shown empty.
        If Rows.Count = 0 Then
            CurrentRow = Nothing
            Me.MasterView.TableAddNewRow.CancelAddNewRow()
            Me.TableElement.UpdateView()
        End If

        If _ConductorGrid IsNot Nothing Then
            _ConductorGrid.R_NotifyAll(R_eGridStatus.Normal)
        End If

        If _MoverUnbound IsNot Nothing Then
            _MoverUnbound._EnableDisableButton()
        End If
    End Sub

    ''' <summary>
    ''' Nothing is raised on an empty grid. An exception from an R_ServiceSaveBatch handler reaches
    ''' R_SaveBatchClick, so R_AfterSaveBatch is skipped.
    ''' </summary>
    Private Sub _SaveBatchClick()
        If Rows.Count > 0 Then

            RaiseEvent R_ServiceSaveBatch(Me.Rows)
            RaiseEvent R_AfterSaveBatch(Me.Rows)
        End If
    End Sub

    Private Sub svc_PreviewDragDrop(ByVal sender As Object, ByVal e As RadDropEventArgs)
        Dim loex As New R_Exception
        Try


            ' Both casts assume a data row is dragged onto a data row; any other target throws,
            ' and the catch below sets Handled so the drop is cancelled.
            Dim dataSource As GridDataRowElement = CType(CType(CType(e, RadDragEventArgs).DragInstance, SnapshotDragItem).Item, GridDataRowElement)
            Dim dropTarget As GridDataRowElement = CType(CType(e, RadDragDropEventArgs).HitTarget, GridDataRowElement)

            Dim dragRowIndex As Integer = dataSource.RowInfo.Index
            Dim dropRowIndex As Integer = _GetTargetRowIndex(dropTarget, e.DropLocation)

            ' Dropping a row on its own upper half yields its own index, so no event is raised.
            If (dragRowIndex = dropRowIndex) Then
                Return
            End If

            Dim loMode As R_eUnboundMode
            Dim loCurrentData As GridViewDataRowInfo
            Dim loAboveData As GridViewDataRowInfo
            Dim loBelowData As GridViewDataRowInfo

            ' Example: dragging row 4 onto the upper half of row 1 gives drop index 1, Up mode,
            ' above row 0 and below row 1.
            If (dragRowIndex > dropRowIndex) Then
                loMode = R_eUnboundMode.Up
            Else
                loMode = R_eUnboundMode.Down
            End If

            loCurrentData = CType(CType(CType(CType(e, Telerik.WinControls.RadDragEventArgs).DragInstance, Telerik.WinControls.UI.SnapshotDragItem).Item, Telerik.WinControls.UI.GridRowElement), Telerik.WinControls.UI.GridDataRowElement).RowInfo

            If loMode = R_eUnboundMode.Up Then
                ' Dropping above the first row leaves no row above.
                If dropRowIndex = 0 Then
                    loAboveData = Nothing
                Else
                    loAboveData = CType(Rows(dropRowIndex - 1), GridViewDataRowInfo)
                End If
                loBelowData = CType(Rows(dropRowIndex), GridViewDataRowInfo)
            Else
                ' In Down mode the drop index can equal Rows.Count when dropping on the lower half
                ' of the last row. Checking the drop index first avoids reading past the end.
                If dropRowIndex = Rows.Count Then
                    loBelowData = Nothing
                Else
                    loBelowData = CType(Rows(dropRowIndex), GridViewDataRowInfo)
                End If

                ' In Down mode the drop index is greater than the drag index, so index minus one
                ' is never negative. Example: dragging row 1 onto the lower half of row 3 gives
                ' drop index 4, above row 3, below row 4 or Nothing with four rows.
                loAboveData = CType(Rows(dropRowIndex - 1), GridViewDataRowInfo)
            End If

            RaiseEvent R_PreviewDragDrop(e.Handled, loCurrentData, loAboveData, loBelowData)
        Catch ex As Exception
            loex.Add(ex)
            ' Any failure while working out the neighbours cancels the drop.
            e.Handled = True
        End Try
        If loex.Haserror Then
            ' The form is found with FindForm here rather than through _FormOwner.
            CType(FindForm(), R_FormBase).R_DisplayException(loex)
        End If
    End Sub

    Private Sub _setCulture()

        Dim loEx As New R_Exception
        Try
            For Each lcolumn As GridViewDataColumn In Columns
                Dim lotype As Type = lcolumn.GetType

                ' Every column must expose R_IResourceLanguage; the first that does not shows a
                ' message and ends the method, so no header is translated.
                If lotype.GetInterface("R_IResourceLanguage", True) IsNot Nothing Then
                    If Not String.IsNullOrEmpty(lcolumn.HeaderText) Then
                        ' Late binding through Object reaches R_ResourceId; an empty resource id
                        ' takes the header text as its key.
                        With CType(lcolumn, Object)
                            If String.IsNullOrEmpty(.R_ResourceId) Then
                                .R_ResourceId = .HeaderText
                            End If
                        End With
                    End If
                Else
                    MsgBox("Developer Error - You have to use R_DataColumn for R_RadGridViewMover")
                    Exit Sub
                End If
            Next

            ' Runs only after every column passed the check above.
            For Each loColumn As GridViewDataColumn In Me.Columns
                If Not String.IsNullOrEmpty(loColumn.HeaderText) Then
                    loColumn.setTextLanguageBased(loColumn, Nothing)
                End If
            Next
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If

    End Sub

    Private Sub _createColumn(ByVal DTOParam As Object)
        Dim lcFieldName As String
        Dim loType As Type

        Dim loResult As Object = DTOParam

        ' Takes the first generic argument, so the result must be generic, such as List(Of T); a
        ' non-generic result such as an array has none, and this throws.
        loType = loResult.GetType.GetGenericArguments()(0)

        Dim lcColArray() As System.Reflection.PropertyInfo = loType.GetProperties

        For Each loColumnItem As System.Reflection.PropertyInfo In lcColArray
            If loColumnItem.Name = "ExtensionData" Then
                Continue For
            End If

            ' Types are matched by short name, case-insensitively under Option Compare Text;
            ' Nullable(Of Int32) is named Nullable`1, so such properties, like Int64 or Double
            ' ones, get no column.
            Dim lcColumnType As String = loColumnItem.PropertyType.Name.ToString()

            If lcColumnType = "String" Or lcColumnType.Equals("String") Then

                lcFieldName = loColumnItem.Name

                Dim lcTextBoxColumn As New R_GridViewTextBoxColumn
                lcTextBoxColumn.HeaderText = lcFieldName
                lcTextBoxColumn.Name = lcFieldName
                lcTextBoxColumn.FieldName = lcFieldName
                lcTextBoxColumn.R_ResourceId = lcFieldName
                Me.Columns.Add(lcTextBoxColumn)
            ElseIf lcColumnType = "Int32" Or lcColumnType.Equals("Int32") _
              Or lcColumnType = "Int16" Or lcColumnType.Equals("Int16") Then

                ' Int16 and Int32 share the decimal column type, held to zero decimal places.
                Dim lcIntColumn As New R_GridViewDecimalColumn
                lcFieldName = loColumnItem.Name
                lcIntColumn.HeaderText = lcFieldName
                lcIntColumn.Name = lcFieldName
                lcIntColumn.FieldName = lcFieldName
                lcIntColumn.R_ResourceId = lcFieldName
                lcIntColumn.DecimalPlaces = 0
                Me.Columns.Add(lcIntColumn)
            ElseIf lcColumnType = "DateTime" Or lcColumnType.Equals("DateTime") Then
                Dim lcdateTimeColumn As New R_GridViewDateTimeColumn

                lcFieldName = loColumnItem.Name

                lcdateTimeColumn.HeaderText = lcFieldName
                lcdateTimeColumn.Name = lcFieldName
                lcdateTimeColumn.FieldName = lcFieldName
                ' Dates are edited and shown as day/month/year whatever the current culture.
                lcdateTimeColumn.CustomFormat = "dd/MM/yyyy"
                lcdateTimeColumn.Format = System.Windows.Forms.DateTimePickerFormat.Custom
                lcdateTimeColumn.FormatString = "{0:dd/MM/yyyy}"
                lcdateTimeColumn.R_ResourceId = lcFieldName
                Me.Columns.Add(lcdateTimeColumn)
            ElseIf lcColumnType = "Boolean" Or lcColumnType.Equals("Boolean") Then
                Dim lcBooleanColumn As New R_GridViewCheckBoxColumn
                lcFieldName = loColumnItem.Name
                lcBooleanColumn.HeaderText = lcFieldName
                lcBooleanColumn.Name = lcFieldName
                lcBooleanColumn.FieldName = lcFieldName
                lcBooleanColumn.R_ResourceId = lcFieldName
                Me.Columns.Add(lcBooleanColumn)
            ElseIf lcColumnType = "Decimal" Or lcColumnType.Equals("Decimal") Then
                Dim lcDecimalColumn As New R_GridViewDecimalColumn
                lcFieldName = loColumnItem.Name
                lcDecimalColumn.HeaderText = lcFieldName
                lcDecimalColumn.Name = lcFieldName
                lcDecimalColumn.FieldName = lcFieldName
                lcDecimalColumn.R_ResourceId = lcFieldName
                Me.Columns.Add(lcDecimalColumn)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Each permission is the original setting ANDed with the access right. Example: original add
    ''' True with access add False leaves adding off.
    ''' </summary>
    Private Sub _DataAddedComplete()
        _lAllowGridAdd = _lOriginalAllowGridAdd
        _lAllowGridEdit = _lOriginalAllowGridEdit
        _lAllowGridDelete = _lOriginalAllowGridDelete

        AllowAddNewRow = _lAllowGridAdd And _lAccessAllowAddNewRow
        AllowEditRow = _lAllowGridEdit And _lAccessAllowEditRow
        AllowDeleteRow = _lAllowGridDelete And _lAccessAllowDeleteRow
    End Sub

    Private Function _GetTargetRowIndex(ByVal row As GridDataRowElement, ByVal dropLocation As System.Drawing.Point) As Integer
        ' A drop on the lower half counts as after the row. Example: height 30 gives center 15, so
        ' Y 20 returns index plus one.
        Dim center As Integer = CInt(row.Size.Height / 2)
        Dim index As Integer = row.RowInfo.Index
        If dropLocation.Y > center Then
            index += 1
        End If
        Return index
    End Function
    ''' <summary>
    ''' Each key is a column name and each value its target index; unknown names are skipped. Moves
    ''' run in dictionary order, so a later move can shift a column placed earlier: moving A to 0
    ''' and then B to 0 leaves A at 1.
    ''' </summary>
    Public Sub R_ReorderingColumns(ByVal poParam As Dictionary(Of String, Integer))
        Dim loColumns As Dictionary(Of String, Integer) = poParam
        Dim loMove As GridViewDataColumn = Nothing
        Dim loEx As New R_Exception
        Try
            If loColumns IsNot Nothing AndAlso ColumnCount > 0 Then
                For Each loResult As KeyValuePair(Of String, Integer) In loColumns

                    loMove = Nothing
                    loMove = Columns.Where(Function(x) x.Name = loResult.Key).FirstOrDefault

                    If loMove IsNot Nothing Then
                        CType(MasterTemplate, GridViewTemplate).Columns.Move(loMove.Index, CType(loResult.Value, Integer))
                    End If
                Next
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If

    End Sub
#End Region

#Region "Telerik Events"

    Private Sub R_RadGridUnbound_CurrentRowChanged(ByVal sender As Object, ByVal e As CurrentRowChangedEventArgs) Handles Me.CurrentRowChanged
        ' Skipped in the designer so no R_Display handler runs at design time.
        If DesignMode Then
            Exit Sub
        End If
        If CType(sender, RadGridView).CurrentRow IsNot Nothing Then
            ' An exact type comparison, so subclasses of GridViewDataRowInfo do not raise
            ' R_Display.
            If CType(sender, RadGridView).CurrentRow.GetType.Equals(GetType(GridViewDataRowInfo)) Then
                RaiseEvent R_Display(e.CurrentRow.Cells, R_GridMode)
            End If
        End If
    End Sub
    Private Sub R_RadGridView_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        Dim loEx As New R_Exception
        Try
            ' Grouping and sorting are off so the shown order stays the loaded order, which drag
            ' reordering and the mover rely on.
            ShowGroupedColumns = False
            ShowGroupPanel = False
            EnableSorting = False
            EnableCustomSorting = False

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If

    End Sub

    Friend Sub _OnRowsCollectionChanged(ByVal sender As Object, ByVal e As Telerik.WinControls.Data.NotifyCollectionChangedEventArgs)
        Dim loEx As New R_Exception
        Try
            ' Only Move actions are reported; adds, removes and resets during a load raise
            ' nothing.
            If e.Action = NotifyCollectionChangedAction.Move Then

                Dim loMove As R_eMoveAction

                If TypeOf sender Is GridViewRowCollection Then
                    loMove = R_eMoveAction.ByDragDrop
                Else
                    loMove = R_eMoveAction.ByMover
                End If

                RaiseEvent R_RowsCollectionChanged(Me, loMove)
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            CType(FindForm(), R_FormBase).R_DisplayException(loEx)
        End If

    End Sub
#End Region


#Region "Constructor"
    Public Sub New()
        MyBase.New()

        ' Hooked in the constructor so drag previews and row moves are caught before any data is
        ' loaded.
        Dim svc As RadDragDropService = GridViewElement.GetService(Of RadDragDropService)()
        AddHandler svc.PreviewDragDrop, AddressOf svc_PreviewDragDrop
        AddHandler Rows.CollectionChanged, AddressOf _OnRowsCollectionChanged
    End Sub

    ''' <summary>
    ''' Drag reordering and single selection are set after the base initialisation, so they override
    ''' designer values.
    ''' </summary>
    Public Overrides Sub EndInit()
        MyBase.EndInit()
        Me.AllowDrop = True
        MyBase.AllowRowReorder = True
        MyBase.MultiSelect = False

        MyBase.EnableGrouping = False
        MyBase.EnableCustomGrouping = False
    End Sub
#End Region
End Class
