' Extends a Telerik grid so users can move data rows from one R_RadGridViewDragDrop to another,
' either by dragging them or by calling R_MoveRows. Each move first calls R_Validate on both
' grids: Remove on the source, then Insert on the target. That raises R_MoveValidation, and any
' handler can cancel the move. The bound items are then taken out of the source's data list and
' put into the target's. For drag-drop, when _Mover or _MoverUpDown is set, each moved item is
' also recorded in that object's add/remove collections, and moving an item back undoes the
' earlier record. EndInit must run to make the grid read-only and multi-select and to attach the
' drag-drop service handlers. Errors are gathered in R_Exception and shown through the owning
' form.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports System.Drawing
Imports System.ComponentModel
Imports R_Common

<Global.System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.RadGridView))> _
Partial Public Class R_RadGridViewDragDrop
    Inherits R_RadGridViewBase

    ''' <summary>
    ''' Links to a mover object. When set, dropped rows update its add/remove collections and button
    ''' state. _Mover is checked first, so _MoverUpDown is used only while _Mover is Nothing.
    ''' </summary>
    Public _Mover As R_Mover = Nothing
    Public _MoverUpDown As R_MoverUpDown = Nothing
    ''' <summary>
    ''' Backing value for R_MoverGridType. No other member of this class reads it.
    ''' </summary>
    Private _eMoverGridType As R_eMoverGridType = R_eMoverGridType.Whole
    ''' <summary>
    ''' Holds the license object that LicenseManager.Validate returns in the constructor.
    ''' </summary>
    Private loLicense As R_License = Nothing

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As Global.System.ComponentModel.IContainer)
        ' The parameterless constructor runs first, so components and the license check are set up
        ' before the control joins the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        InitializeComponent()

        Try
            ' If validation throws, a message box is shown and construction goes on, but
            ' ShowGroupPanel = False is then skipped because it sits after Validate in the same
            ' Try.
            loLicense = DirectCast(LicenseManager.Validate(GetType(R_RadGridViewDragDrop), Me), R_License)
            ShowGroupPanel = False
        Catch ex As Exception
            MsgBox("R_RadGridViewDragDrop - New " & ex.Message)
        End Try
    End Sub

    <Browsable(False),
        Obsolete("Not used again!"),
        Category("Sollania Mover Grid Type"),
        Description("Mover data updating type of current grid"),
        DefaultValue(1)>
    Public Property R_MoverGridType As R_eMoverGridType
        Get
            Return _eMoverGridType
        End Get
        Set(value As R_eMoverGridType)
            _eMoverGridType = value
        End Set
    End Property

    ''' <summary>
    ''' A null poEntity is ignored and the grid keeps its current rows.
    ''' </summary>
    Public Overrides Sub R_RefreshGrid(poEntity As Object)
        Dim loEx As New R_Exception

        Try
            If poEntity IsNot Nothing Then
                _RefreshGrid(poEntity)
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Raised before rows leave (Remove) or arrive (Insert). A handler sets plCancel to True to
    ''' stop the whole move.
    ''' </summary>
    Public Event R_MoveValidation(peAction As R_eMoverStatus,
                                  poListEntity As List(Of GridViewRowInfo),
                                  ByRef plCancel As Boolean)

    Friend Sub R_Validate(peAction As R_eMoverStatus,
                          poListEntity As List(Of GridViewRowInfo),
                          ByRef plCancel As Boolean)
        Dim loEx As New R_Exception

        Try
            ' Reset so that with no handler, or handlers that leave it alone, the move goes ahead.
            ' Handler exceptions are displayed here, not rethrown, so callers still read plCancel
            ' afterwards.
            plCancel = False
            RaiseEvent R_MoveValidation(peAction, poListEntity, plCancel)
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
    ''' <summary>
    ''' Moving to the same grid is ignored. Without plMoveAll, the selected rows plus the current
    ''' row are moved; with it, every row is moved. Errors are shown through the form that contains
    ''' this grid, found with FindForm.
    ''' </summary>
    Public Sub R_MoveRows(poTargetGrid As R_RadGridViewDragDrop, Optional plMoveAll As Boolean = False)
        Dim loEx As New R_Exception

        Try
            If poTargetGrid Is Me Then
                Return
            End If

            If Not plMoveAll Then
                Dim loSelectedRow As List(Of GridViewRowInfo) = Me.SelectedRows.ToList

                If Not IsNothing(Me.CurrentRow) Then
                    Dim loCurrentRow As GridViewRowInfo = Me.CurrentRow
                    ' The current row may not be selected. It is added so it moves too, and
                    ' Contains keeps it from being listed twice.
                    If Not loSelectedRow.Contains(loCurrentRow) Then
                        loSelectedRow.Add(loCurrentRow)
                    End If
                End If
                _MoveRows(poTargetGrid, loSelectedRow)
            Else
                Dim loTotaRow As List(Of GridViewRowInfo) = Me.Rows.ToList
                _MoveRows(poTargetGrid, loTotaRow)
            End If

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            DirectCast(Me.FindForm, R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    Private Sub _RefreshGrid(poEntity As Object)
        Dim loResult As Object = Nothing
        Dim loEx As New R_Exception

        Try
            ' The service handler is expected to fill loResult by reference. Nothing is treated as
            ' a missing Get method and raised as error EFC017.
            _RaiseServiceGetListRecord(poEntity, loResult)

            'Jika tidak ada loResult berarti method Get tidak ada
            If loResult Is Nothing Then
                Throw New Exception(R_ExternalException.R_GetClassError("EFC017", String.Empty, String.Empty, String.Empty).ErrDescp)
            End If

            ' The BindingSource is detached from the old list before the new result is bound.
            DirectCast(Me.DataSource, BindingSource).DataSource = Nothing
            DirectCast(Me.DataSource, BindingSource).DataSource = loResult

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If
    End Sub


    ''' <summary>
    ''' Drag-drop version, called only after both validations pass. lnSource is 1 when the source
    ''' grid is the mover's source grid, 2 when it is the mover's target grid, and 0 otherwise. With
    ''' 0, the lists still change but no collections are updated.
    ''' </summary>
    Private Sub _MoveRows(loTargetGrid As R_RadGridViewDragDrop,
                          loSourceGrid As R_RadGridViewDragDrop,
                          loSelectedRows As IList(Of GridViewRowInfo),
                          lnIndex As Integer)
        Dim lnSource As Integer = 0

        If _Mover IsNot Nothing Then
            If loSourceGrid Is _Mover.R_SourceGrid Then
                lnSource = 1
            ElseIf loSourceGrid Is _Mover.R_TargetGrid Then
                lnSource = 2
            End If
        ElseIf _MoverUpDown IsNot Nothing Then
            If loSourceGrid Is _MoverUpDown.R_SourceGrid Then
                lnSource = 1
            ElseIf loSourceGrid Is _MoverUpDown.R_TargetGrid Then
                lnSource = 2
            End If
        Else

        End If

        ' Both grids stop repainting during the batch. Finally makes sure EndUpdate runs even if a
        ' list operation throws.
        loSourceGrid.BeginUpdate()
        loTargetGrid.BeginUpdate()
        Try
        ' Goes backwards and inserts every item at the same lnIndex, so the items keep their list
        ' order. Example: rows A, B, C dropped at index 2: C goes to 2, then B at 2 pushes C to 3,
        ' then A at 2 gives A, B, C at 2, 3, 4.
        For i As Integer = loSelectedRows.Count - 1 To 0 Step -1
            Dim lrowTemp As GridViewRowInfo = loSelectedRows(i)

            ' Summary rows are skipped because they are not entries of the bound list.
            If TypeOf lrowTemp Is GridViewSummaryRowInfo Then
                Continue For
            End If

            Dim loTargetBindingList As IList = DirectCast(loTargetGrid.DataSource, IList)
            Dim loSourceBindingList As IList = DirectCast(loSourceGrid.DataSource, IList)

            loSourceBindingList.Remove(lrowTemp.DataBoundItem)
            loTargetBindingList.Insert(lnIndex, lrowTemp.DataBoundItem)


            'Updating Object
            If _Mover IsNot Nothing Then
                ' Item moving out of the mover's source grid. If it was pending removal (moved out
                ' of the target grid earlier), that entry is dropped; otherwise it is recorded as
                ' an addition. Example: drag X from target to source and X lands in
                ' _oCollectionRemove; drag it back and it leaves that collection, so neither
                ' collection holds X.
                If lnSource = 1 Then
                    If _Mover._oCollectionRemove.Contains(lrowTemp.DataBoundItem) Then
                        _Mover._oCollectionRemove.Remove(lrowTemp.DataBoundItem)
                    Else
                        _Mover._oCollectionAdd.Add(lrowTemp.DataBoundItem)
                    End If
                ElseIf lnSource = 2 Then
                    If _Mover._oCollectionAdd.Contains(lrowTemp.DataBoundItem) Then
                        _Mover._oCollectionAdd.Remove(lrowTemp.DataBoundItem)
                    Else
                        _Mover._oCollectionRemove.Add(lrowTemp.DataBoundItem)
                    End If
                End If

                ' Called after each item so the mover's buttons match its collections.
                _Mover.EnableDisableButton()
            ElseIf _MoverUpDown IsNot Nothing Then
                If lnSource = 1 Then
                    If _MoverUpDown._oCollectionRemove.Contains(lrowTemp.DataBoundItem) Then
                        _MoverUpDown._oCollectionRemove.Remove(lrowTemp.DataBoundItem)
                    Else
                        _MoverUpDown._oCollectionAdd.Add(lrowTemp.DataBoundItem)
                    End If
                ElseIf lnSource = 2 Then
                    If _MoverUpDown._oCollectionAdd.Contains(lrowTemp.DataBoundItem) Then
                        _MoverUpDown._oCollectionAdd.Remove(lrowTemp.DataBoundItem)
                    Else
                        _MoverUpDown._oCollectionRemove.Add(lrowTemp.DataBoundItem)
                    End If
                End If

                ' Same bookkeeping as the _Mover branch, applied to the up/down mover.
                _MoverUpDown.EnableDisableButton()
            Else

            End If

        Next
        Finally
            loSourceGrid.EndUpdate(True)
            loTargetGrid.EndUpdate(True)
        End Try
    End Sub

    ''' <summary>
    ''' Version used by R_MoveRows. The target's Insert validation runs only if the source did not
    ''' cancel. Data rows are appended to the end of the target in list order. Mover collections are
    ''' not touched. Errors are rethrown by ThrowExceptionIfErrors so R_MoveRows can display them.
    ''' </summary>
    Private Sub _MoveRows(poTargetGrid As R_RadGridViewDragDrop,
                          poMoveRows As IList(Of GridViewRowInfo))
        Dim llCancel As Boolean = False
        Dim loEx As New R_Exception

        Try
            'Melakukan validasi sebelum remove
            R_Validate(R_eMoverStatus.Remove, poMoveRows, llCancel)
            If llCancel Then
                Return
            End If

            llCancel = False
            poTargetGrid.R_Validate(R_eMoverStatus.Insert, poMoveRows, llCancel)
            If llCancel Then
                Return
            End If

            Me.BeginUpdate()
            poTargetGrid.BeginUpdate()
            Try
            For i As Integer = 0 To poMoveRows.Count - 1
                Dim lrowTemp As GridViewRowInfo = poMoveRows(i)

                If TypeOf lrowTemp Is GridViewDataRowInfo Then
                    ' DataSource is used late-bound, so Remove and Add are resolved at run time on
                    ' whatever object the grid is bound to.
                    DirectCast(Me.DataSource, Object).Remove(lrowTemp.DataBoundItem)
                    DirectCast(poTargetGrid.DataSource, Object).Add(lrowTemp.DataBoundItem)
                End If
            Next
            Finally
                Me.EndUpdate(True)
                poTargetGrid.EndUpdate(True)
            End Try
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

    End Sub

    ''' <summary>
    ''' Does nothing when the grid has no rows. Otherwise the save-batch event gets the rows, and
    ''' then the after-save event gets R_Utility.Clone of the bound data together with the same
    ''' rows.
    ''' </summary>
    Private Sub _SaveBatchClick()
        If Me.Rows.Count > 0 Then
            _RaiseServiceSaveBatch(Me.Rows)
            Dim loResult As Object = R_Utility.Clone(DirectCast(Me.DataSource, BindingSource).DataSource)
            _RaiseAfterSaveBatch(loResult, Me.Rows)
        End If
    End Sub


    ''' <summary>
    ''' Returns the component type of the binding source's first property descriptor, or Nothing
    ''' when it exposes no properties.
    ''' </summary>
    Private Function _getBindingSourceType(poBindingSource As BindingSource) As Type
        Dim loTypeList As ITypedList = poBindingSource
        Dim loProperties As PropertyDescriptorCollection = loTypeList.GetItemProperties(Nothing)

        If loProperties Is Nothing OrElse loProperties.Count = 0 Then
            Return Nothing
        End If

        Return loProperties(0).ComponentType.UnderlyingSystemType
    End Function

    ''' <summary>
    ''' Setup runs only at run time. Every column must implement R_IResourceLanguage. The first
    ''' column that does not shows a developer message and exits, and then localization, the
    ''' read-only flags and the drag-drop handlers are all left unset.
    ''' </summary>
    Public Overrides Sub EndInit()
        MyBase.EndInit()

        If Not Me.DesignMode Then
            Dim loEx As New R_Exception

            Try

                If Not Me.DesignMode Then

                    For Each itmColumn As GridViewDataColumn In Me.Columns
                        Dim ltypeVariable As Type = itmColumn.GetType

                        If ltypeVariable.GetInterface("R_IResourceLanguage", True) IsNot Nothing Then
                            If Not String.IsNullOrEmpty(itmColumn.HeaderText) Then
                                ' Late-bound through CObj because R_ResourceId belongs to the
                                ' R_IResourceLanguage column type, not GridViewDataColumn. An
                                ' empty resource id takes the header text as its key.
                                With CObj(itmColumn)
                                    If String.IsNullOrEmpty(.R_ResourceId) Then
                                        .R_ResourceId = .HeaderText
                                    End If
                                End With
                            End If
                        Else
                            MsgBox("Developer Error - You have to use R_DataColumn for R_RadGridViewDragDrop")
                            Exit Sub
                        End If
                    Next

                    ' A second pass, reached only after every column passed the interface check.
                    ' It applies the localized header text.
                    For Each itmColumn As GridViewDataColumn In Me.Columns
                        If Not String.IsNullOrEmpty(itmColumn.HeaderText) Then
                            itmColumn.setTextLanguageBased(itmColumn, Nothing)
                        End If
                    Next

                    ' Users cannot add, delete or edit rows, so rows change only by moving.
                    ' MultiSelect lets several rows be dragged together.
                    AllowAddNewRow = False
                    AllowDeleteRow = False
                    AllowEditRow = False
                    MultiSelect = True

                    'Telerik.NET Dragdrop
                    Dim dragDropService As RadDragDropService = GridViewElement.GetService(Of RadDragDropService)()
                    AddHandler dragDropService.PreviewDragStart, AddressOf PreviewDragStartService
                    AddHandler dragDropService.PreviewDragDrop, AddressOf PreviewDragDropService
                    AddHandler dragDropService.PreviewDragOver, AddressOf PreviewDragOverService
                    AddHandler dragDropService.PreviewDragHint, AddressOf PreviewDragHintService

                    ' Swaps the default data-row behavior for R_RowSelectionGridBehavior, which
                    ' handles the mouse on data rows.
                    With DirectCast(GridBehavior, BaseGridBehavior)
                        .UnregisterBehavior(GetType(GridViewDataRowInfo))
                        .RegisterBehavior(GetType(GridViewDataRowInfo), New R_RowSelectionGridBehavior)
                    End With
                End If
            Catch ex As Exception
                loEx.Add(ex)
            End Try

            If loEx.Haserror AndAlso _FormOwner IsNot Nothing Then
                _FormOwner.R_DisplayException(loEx)
            End If
        End If

    End Sub

    Private Sub R_RadGridViewDragDrop_FilterChanging(sender As Object, e As Telerik.WinControls.UI.GridViewCollectionChangingEventArgs) Handles Me.FilterChanging
        ' Selection is cleared only when OldStartingIndex is -1 and the current row is the first
        ' row, index 0.
        If e.OldStartingIndex = -1 AndAlso DirectCast(sender, R_RadGridViewDragDrop).CurrentRow IsNot Nothing AndAlso DirectCast(sender, R_RadGridViewDragDrop).CurrentRow.Index = 0 Then
            DirectCast(sender, R_RadGridViewDragDrop).ClearSelection()
        End If
    End Sub

    Private Sub R_RadGridView_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim loEx As New R_Exception

        Try
            ShowGroupedColumns = True
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        If loEx.Haserror Then
            _FormOwner.R_DisplayException(loEx)
        End If
    End Sub

    'Telerik.NET Dragdrop Begin
    Private Sub PreviewDragStartService(ByVal sender As Object, ByVal e As PreviewDragStartEventArgs)
        ' Every drag may start here. Whether a drop is allowed is decided in
        ' PreviewDragOverService.
        e.CanStart = True
    End Sub

    ''' <summary>
    ''' Handles drops of data rows only; any other drag instance returns early. e.Handled is set
    ''' before the target is resolved.
    ''' </summary>
    Private Sub PreviewDragDropService(ByVal sender As Object, ByVal e As RadDropEventArgs)
        Dim dragGrid As GridDataRowElement = TryCast(e.DragInstance, GridDataRowElement)

        If IsNothing(dragGrid) Then
            Return
        End If

        e.Handled = True

        Dim hitItem As RadItem = DirectCast(e.HitTarget, RadItem)
        Dim targetGrid As R_RadGridViewDragDrop = hitItem.ElementTree.Control

        If IsNothing(targetGrid) Then
            Return
        End If

        Dim sourceGrid As R_RadGridViewDragDrop = dragGrid.ElementTree.Control

        ' Works out the insert position. Dropping on the table area or a summary row appends at
        ' the end. On a data row, the index is that row's index, plus 1 when the drop point's Y is
        ' past half the row height. Example: a row 30 high gives a half of 15; dropping at Y = 20
        ' on row 3 gives index 4, so the rows go after row 3.
        Dim index As Integer = targetGrid.RowCount
        If TypeOf hitItem Is GridTableElement Or TypeOf hitItem Is GridSummaryRowElement Then
            index = targetGrid.Rows.Count
        Else
            Dim dataRowElement As GridDataRowElement = DirectCast(hitItem, GridDataRowElement)
            If Not IsNothing(dataRowElement) Then
                Dim isCapturedDropLocationEndOfRow As Integer = CInt((dataRowElement.Size.Height / 2))
                index = dataRowElement.RowInfo.Index

                If e.DropLocation.Y > isCapturedDropLocationEndOfRow Then
                    index += 1
                End If

            End If
        End If

        ' An index of -1 is clamped to 0 so the insert position is never negative.
        If index = -1 Then
            index = 0
        End If

        ' Same rule as R_MoveRows: the selected rows plus the current row, counted once.
        Dim selectedRows As List(Of GridViewRowInfo) = sourceGrid.SelectedRows.ToList

        If Not IsNothing(sourceGrid.CurrentRow) Then
            Dim loCurrentRow As GridViewRowInfo = sourceGrid.CurrentRow
            If Not selectedRows.Contains(loCurrentRow) Then
                selectedRows.Add(loCurrentRow)
            End If
        End If

        Dim llCancel As Boolean = False

        'Melakukan validasi sebelum remove
        sourceGrid.R_Validate(R_eMoverStatus.Remove, selectedRows, llCancel)
        If llCancel Then
            Return
        End If

        llCancel = False
        targetGrid.R_Validate(R_eMoverStatus.Insert, selectedRows, llCancel)
        If llCancel Then
            Return
        End If

        _MoveRows(targetGrid, sourceGrid, selectedRows, index)
    End Sub

    ''' <summary>
    ''' A drop is allowed only when a data row is over a data row, the table area or a summary row
    ''' of a different R_RadGridViewDragDrop. The same grid, or a control of another type, refuses
    ''' it. Drags that are not data rows leave CanDrop unchanged.
    ''' </summary>
    Private Sub PreviewDragOverService(ByVal sender As Object, ByVal e As RadDragOverEventArgs)
        If TypeOf e.DragInstance Is GridDataRowElement Then
            Dim sourceGrid As R_RadGridViewDragDrop = DirectCast(DirectCast(e.DragInstance, GridDataRowElement).ElementTree.Control, R_RadGridViewDragDrop)
            Dim targetGrid As R_RadGridViewDragDrop = Nothing

            If TypeOf e.HitTarget Is GridDataRowElement Then
                targetGrid = TryCast(DirectCast(e.HitTarget, GridDataRowElement).ElementTree.Control, R_RadGridViewDragDrop)

            ElseIf TypeOf e.HitTarget Is GridTableElement Then
                targetGrid = TryCast(DirectCast(e.HitTarget, GridTableElement).ElementTree.Control, R_RadGridViewDragDrop)

            ElseIf TypeOf e.HitTarget Is GridSummaryRowElement Then
                targetGrid = TryCast(DirectCast(e.HitTarget, GridSummaryRowElement).ElementTree.Control, R_RadGridViewDragDrop)
            End If

            If targetGrid IsNot Nothing Then
                If sourceGrid Is targetGrid Then
                    e.CanDrop = False
                    Return
                End If
            Else
                e.CanDrop = False
                Return
            End If

            e.CanDrop = TypeOf e.HitTarget Is GridDataRowElement Or
                        TypeOf e.HitTarget Is GridTableElement Or
                        TypeOf e.HitTarget Is GridSummaryRowElement
        End If
    End Sub

    Private Sub PreviewDragHintService(ByVal sender As Object, ByVal e As PreviewDragHintEventArgs)
        Dim dragGrid As GridDataRowElement = TryCast(e.DragInstance, GridDataRowElement)
        If dragGrid Is Nothing Then
            Return
        End If

        Dim sourceGrid As R_RadGridViewDragDrop = DirectCast(dragGrid.ElementTree.Control, R_RadGridViewDragDrop)
        ' The default hint is replaced by an image of the selected rows of this grid.
        Dim bmp As Bitmap = GetBitmap()

        e.DragHint = bmp
        e.UseDefaultHint = False


    End Sub

    ''' <summary>
    ''' The hint height is the sum of the actual heights of the selected rows that have row
    ''' elements. The width is the first visual row's width plus half of it as a left margin, and
    ''' the rows are drawn stacked at that margin. Example: a 400-wide row gives offsetX 200, a
    ''' 600-wide bitmap, and rows drawn from x = 200.
    ''' </summary>
    Private Function GetBitmap() As Bitmap
        Dim totalHeight As Size = Size.Empty
        For i As Integer = 0 To Me.SelectedRows.Count - 1
            ' Rows with no row element are skipped in both the measuring and the drawing loops, so
            ' the height matches what is drawn.
            Dim row As GridRowElement = Me.TableElement.GetRowElement(Me.SelectedRows(i))
            If row IsNot Nothing Then
                totalHeight.Height = (totalHeight.Height + Me.SelectedRows(i).GetActualHeight(row.TableElement))
            End If
        Next


        totalHeight.Width = Me.TableElement.VisualRows(0).ControlBoundingRectangle.Width
        ' With no measurable row, the first visual row's height is used so the bitmap size is
        ' never zero.
        If totalHeight.Height = 0 Then
            totalHeight.Height = Me.TableElement.VisualRows(0).ControlBoundingRectangle.Height
        End If
        Dim offsetX As Integer = CInt((totalHeight.Width / 2))
        Dim newHint As New Bitmap(totalHeight.Width + offsetX, totalHeight.Height)
        Using gr As Graphics = Graphics.FromImage(newHint)
            Dim hintOffsetY As Integer = 0
            Dim j As Integer = 0
            Do While (j < Me.SelectedRows.Count)
                Dim row As GridRowElement = Me.TableElement.GetRowElement(Me.SelectedRows(j))
                If row Is Nothing Then
                    j = (j + 1)
                    Continue Do
                End If
                Using bmp As Bitmap = row.GetAsBitmap(Brushes.White, 0, New SizeF(1, 1))
                    gr.DrawImage(bmp, offsetX, hintOffsetY)
                    ' Each next row is drawn directly below the previous one, offset by its
                    ' bounding height.
                    hintOffsetY += row.ControlBoundingRectangle.Height
                End Using
                j = (j + 1)
            Loop
        End Using
        Return newHint
    End Function
    'Telerik.NET Dragdrop End
End Class
