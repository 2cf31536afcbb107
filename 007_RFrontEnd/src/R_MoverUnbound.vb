' Moves the selected row of a linked unbound grid to the top, up one, down one or to the bottom by
' copying cell values between rows, so the row objects themselves never change places. Each button
' handler gathers the current row and its neighbours at the destination. R_OnPreviewMover then
' raises R_PreviewMover, and a handler can cancel through its ByRef flag. Only if no handler
' cancels does _SwapRows shift the values, reselect the moved row and notify the grid with a Move
' action. Exceptions from handlers or from the move are collected and shown by the hosting form.
Imports R_FrontEnd
Imports System.ComponentModel
Imports R_Common
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI

Namespace Global.R_FrontEnd
Public Class R_MoverUnbound
    Inherits UserControl
    Implements ISupportInitialize

    Public Delegate Sub R_PreviewMoverEventHandler(ByRef plCancel As Boolean, e As R_PreviewMoverEventArgs)

    ''' <summary>
    ''' Grid whose rows the buttons move; every click handler does nothing while it is Nothing.
    ''' </summary>
    Private _GridUnbound As R_RadGridUnbound = Nothing
    <Category("Sollania Mover Grid")> _
    Public Property R_GridUnbound() As R_RadGridUnbound
        Get
            Return _GridUnbound
        End Get
        Set(value As R_RadGridUnbound)
            _GridUnbound = value
            ' Gives the assigned grid a back-reference to this mover; assigning Nothing leaves any
            ' earlier grid's back-reference as it was.
            If _GridUnbound IsNot Nothing Then
                _GridUnbound._MoverUnbound = Me
            End If
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    <Browsable(False)> _
    Public ReadOnly Property R_TopButton() As TallaTec.R_RadButton
        Get
            Return btnTop
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property R_UpButton() As TallaTec.R_RadButton

        Get
            Return btnUp
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property R_DownButton() As TallaTec.R_RadButton

        Get
            Return btnDown
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property R_BottomButton() As TallaTec.R_RadButton

        Get
            Return btnBottom
        End Get
    End Property

    ''' <summary>
    ''' Uses the first selected row found by the scan, not necessarily the current row. It snapshots
    ''' that row's values, then swaps with one neighbour for Up/Down or shifts a block for
    ''' Top/Bottom. Example: rows A,B,C with B selected and Down gives A,C,B with row 2 selected.
    ''' </summary>
    Private Sub _SwapRows(ByVal poRange As R_eUnboundMode)
        Dim liSelectedRowIndex As Integer = -1
        Dim liNewRowIndex As Integer


        For liRowCtr = 0 To _GridUnbound.Rows.Count - 1
            If _GridUnbound.Rows(liRowCtr).IsSelected = True Then
                liSelectedRowIndex = liRowCtr
                Exit For
            End If
        Next

        If liSelectedRowIndex <> -1 Then
            Dim loListData As New List(Of Object)
            For liColCtr = 0 To _GridUnbound.Columns.Count - 1
                ' Values are captured as they are, so the moved row's cells keep their original
                ' types afterwards.
                loListData.Add(_GridUnbound.Rows(liSelectedRowIndex).Cells(liColCtr).Value)
            Next

            ' The neighbour index must stay inside the grid; the Up and Down handlers return early
            ' when the current row is already first or last.
            If poRange = R_eUnboundMode.Down Then
                liNewRowIndex = liSelectedRowIndex + 1
            ElseIf poRange = R_eUnboundMode.Up Then
                liNewRowIndex = liSelectedRowIndex - 1
            End If

            If poRange = R_eUnboundMode.Up Or poRange = R_eUnboundMode.Down Then

                For i = 0 To _GridUnbound.Columns.Count - 1
                    ' The neighbour's values go into the old slot first, then the snapshot fills
                    ' the neighbour, so no cell value is lost mid-swap.
                    _GridUnbound.Rows(liSelectedRowIndex).Cells(i).Value = _GridUnbound.Rows(liNewRowIndex).Cells(i).Value
                    _GridUnbound.Rows(liNewRowIndex).Cells(i).Value = loListData(i)
                Next

                ' Selection and the current-row marker follow the moved values to their new row.
                _ToSelect(liNewRowIndex)

            ElseIf poRange = R_eUnboundMode.Top Or poRange = R_eUnboundMode.Bottom Then
                _ReshuffleRows(loListData, liSelectedRowIndex, poRange)
            End If
        End If
        If _GridUnbound IsNot Nothing Then
            ' The Move notification is raised even when nothing moved, such as Top on the first
            ' row or when no row is selected.
            Dim loNotifyEventArgs As New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Move)
            Me._GridUnbound._OnRowsCollectionChanged(Me, loNotifyEventArgs)
        End If

    End Sub

    Private Sub _ToSelect(ByVal piNewRow As Integer)
        _GridUnbound.Rows(piNewRow).IsSelected = True
        _GridUnbound.Rows(piNewRow).IsCurrent = True
    End Sub

    ''' <summary>
    ''' Rotates values by one row between the selected row and the end it moves to. Example: Top on
    ''' A,B,C,D with C (index 2) selected sets index 2 to B, then index 1 to A, then index 0 to the
    ''' snapshot C, giving C,A,B,D.
    ''' </summary>
    Private Sub _ReshuffleRows(ByVal poList As List(Of Object), ByVal piSelectedRow As Integer, ByVal poRange As R_eUnboundMode)
        If poRange = R_eUnboundMode.Top Then
            Dim _TopRowNumber As Integer = 0
            If piSelectedRow > _TopRowNumber Then
                ' Walks from the selected row toward the top, so each row is read before the next
                ' step overwrites it.
                For liCtrRow = piSelectedRow To _TopRowNumber + 1 Step -1
                    For i = 0 To _GridUnbound.Columns.Count - 1
                        _GridUnbound.Rows(liCtrRow).Cells(i).Value = _GridUnbound.Rows(liCtrRow - 1).Cells(i).Value
                    Next
                Next
                For liColCtr = 0 To _GridUnbound.Columns.Count - 1
                    _GridUnbound.Rows(_TopRowNumber).Cells(liColCtr).Value = poList(liColCtr)
                Next

                _ToSelect(_TopRowNumber)
            End If
        Else
            ' Bottom mirrors Top: the following rows shift up one and the snapshot lands in the
            ' last row. Example: A,B,C,D with B selected gives A,C,D,B; nothing changes if the
            ' selection is already last.
            Dim _BottomRowNumber As Integer = _GridUnbound.Rows.Count - 1
            If piSelectedRow < _BottomRowNumber Then
                For liCtrRow = piSelectedRow To _BottomRowNumber - 1
                    For i = 0 To _GridUnbound.Columns.Count - 1
                        _GridUnbound.Rows(liCtrRow).Cells(i).Value = _GridUnbound.Rows(liCtrRow + 1).Cells(i).Value
                    Next
                Next
                For liColCtr = 0 To _GridUnbound.Columns.Count - 1
                    _GridUnbound.Rows(_BottomRowNumber).Cells(liColCtr).Value = poList(liColCtr)
                Next

                _ToSelect(_BottomRowNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns all four buttons on or off together, based only on whether the grid has rows; the
    ''' position checks for Up and Down happen in their click handlers.
    ''' </summary>
    Friend Sub _EnableDisableButton()
        If _GridUnbound.Rows.Count = 0 Then
            btnTop.Enabled = False
            btnUp.Enabled = False
            btnDown.Enabled = False
            btnBottom.Enabled = False
        Else
            btnTop.Enabled = True
            btnUp.Enabled = True
            btnDown.Enabled = True
            btnBottom.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Raised before each move; a handler sets plCancel to True to stop it, and the args carry the
    ''' current row plus the rows that will sit above and below it.
    ''' </summary>
    Public Event R_PreviewMover As R_PreviewMoverEventHandler

    Private Sub btnTop_Click(sender As Object, e As EventArgs) Handles btnTop.Click
        If _GridUnbound IsNot Nothing Then
            ' For Top, nothing will be above the moved row and the current first row will be below
            ' it.
            R_OnPreviewMover(_GridUnbound._CurrentRow, Nothing, _GridUnbound.Rows(0), R_eUnboundMode.Top)
        End If
    End Sub

    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        If _GridUnbound IsNot Nothing Then
            ' For Up, the row above the destination is two rows up, or Nothing when the current
            ' row is second. The row below is the one directly above. Example: current index 3
            ' gives above = row 1, below = row 2.
            If _GridUnbound.GridNavigator.IsFirstRow(_GridUnbound.CurrentRow) = False Then
                Dim _AboveData As GridViewDataRowInfo
                If _GridUnbound.CurrentRow.Index = 1 Then
                    _AboveData = Nothing
                Else
                    _AboveData = _GridUnbound.Rows(_GridUnbound.CurrentRow.Index - 2)
                End If
                Dim _BelowData As GridViewDataRowInfo = _GridUnbound.Rows(_GridUnbound.CurrentRow.Index - 1)
                R_OnPreviewMover(_GridUnbound._CurrentRow, _AboveData, _BelowData, R_eUnboundMode.Up)
            End If
        End If
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        If _GridUnbound IsNot Nothing Then
            ' Down mirrors Up: above is the next row, below is two rows down, or Nothing when the
            ' current row is second-to-last.
            If _GridUnbound.GridNavigator.IsLastRow(_GridUnbound.CurrentRow) = False Then
                Dim _AboveData As GridViewDataRowInfo = _GridUnbound.Rows(_GridUnbound.CurrentRow.Index + 1)

                Dim _BelowData As GridViewDataRowInfo
                If _GridUnbound.CurrentRow.Index = _GridUnbound.Rows.Count - 2 Then
                    _BelowData = Nothing
                Else
                    _BelowData = _GridUnbound.Rows(_GridUnbound.CurrentRow.Index + 2)
                End If
                R_OnPreviewMover(_GridUnbound._CurrentRow, _AboveData, _BelowData, R_eUnboundMode.Down)
            End If
        End If
    End Sub

    Private Sub btnBottom_Click(sender As Object, e As EventArgs) Handles btnBottom.Click
        If _GridUnbound IsNot Nothing Then
            ' For Bottom, the current last row will be above the moved row and nothing below it.
            R_OnPreviewMover(_GridUnbound._CurrentRow, _GridUnbound.Rows(_GridUnbound.Rows.Count - 1), Nothing, R_eUnboundMode.Bottom)
        End If
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit

    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' Tooltips are filled from the message resources only at run time; in the designer the
        ' buttons keep what was set there.
        If Me.DesignMode = False Then
            Me.R_TopButton.ButtonElement.ToolTipText = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_First", Nothing, "TallaTec_msgrsc")
            Me.R_BottomButton.ButtonElement.ToolTipText = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Last", Nothing, "TallaTec_msgrsc")
            Me.R_UpButton.ButtonElement.ToolTipText = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Up", Nothing, "TallaTec_msgrsc")
            Me.R_DownButton.ButtonElement.ToolTipText = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "_Down", Nothing, "TallaTec_msgrsc")
        End If
    End Sub

    Private Sub R_OnPreviewMover(ByVal poCurrentData As GridViewDataRowInfo, ByVal poAboveData As GridViewDataRowInfo, ByVal poBelowData As GridViewDataRowInfo, ByVal poUnboundMode As R_eUnboundMode)
        Dim loEx As New R_Exception
        Dim llCancel As Boolean = False
        Dim loPreviewMoverEventArgs As New R_PreviewMoverEventArgs(poCurrentData, poAboveData, poBelowData)

        Try
            ' A cancelled move skips both the swap and the Move notification.
            RaiseEvent R_PreviewMover(llCancel, loPreviewMoverEventArgs)
            If llCancel = True Then
                Return
            End If
            _SwapRows(poUnboundMode)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        ' Errors from a handler or from the swap are gathered into loEx; the cast requires the
        ' hosting form to derive from R_FormBase.
        If loEx.Haserror Then
            CType(Me.FindForm, R_FormBase).R_DisplayException(loEx)
        End If

    End Sub

End Class
End Namespace
