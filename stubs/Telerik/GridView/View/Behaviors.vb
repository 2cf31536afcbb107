' Stand-in for the keyboard and mouse behaviours and the navigator of the grid of the third-party WinForms UI
' library that R_FrontEnd is built on (namespace Telerik.WinControls.UI). The grid hands every key and mouse
' press to its GridBehavior, which passes it to the behaviour registered for the current row's type.
Namespace Telerik.WinControls.UI

    Public Interface IGridBehavior
        Sub Initialize(poGridViewElement As RadGridViewElement)
        Function ProcessKey(keys As KeyEventArgs) As Boolean
        Function OnMouseDown(e As MouseEventArgs) As Boolean
    End Interface

    ''' <summary>
    ''' The grid's behaviour: keeps one row behaviour per row type (RegisterBehavior) and routes keys to the
    ''' current row's and mouse presses to the pressed row's behaviour.
    ''' </summary>
    Public Class BaseGridBehavior
        Implements IGridBehavior

        Private ReadOnly _RowBehaviors As New Dictionary(Of Type, IGridBehavior)
        Private _GridViewElement As RadGridViewElement

        Public Sub New()
            RegisterBehavior(GetType(GridViewDataRowInfo), New GridDataRowBehavior())
            RegisterBehavior(GetType(GridViewNewRowInfo), New GridNewRowBehavior())
        End Sub

        Public Sub Initialize(poGridViewElement As RadGridViewElement) Implements IGridBehavior.Initialize
            _GridViewElement = poGridViewElement
            For Each loBehavior As IGridBehavior In _RowBehaviors.Values
                loBehavior.Initialize(poGridViewElement)
            Next
        End Sub

        Public ReadOnly Property GridControl As RadGridView
            Get
                Return If(_GridViewElement Is Nothing, Nothing, _GridViewElement._Grid)
            End Get
        End Property

        Public Sub RegisterBehavior(poRowType As Type, poBehavior As IGridBehavior)
            _RowBehaviors(poRowType) = poBehavior
            If _GridViewElement IsNot Nothing Then poBehavior.Initialize(_GridViewElement)
        End Sub

        Public Sub UnregisterBehavior(poRowType As Type)
            _RowBehaviors.Remove(poRowType)
        End Sub

        ''' <summary>The behaviour registered for the row's type or its nearest base type.</summary>
        Public Function GetBehavior(poRowType As Type) As IGridBehavior
            Dim loType As Type = poRowType
            Do While loType IsNot Nothing
                Dim loBehavior As IGridBehavior = Nothing
                If _RowBehaviors.TryGetValue(loType, loBehavior) Then Return loBehavior
                loType = loType.BaseType
            Loop
            Return Nothing
        End Function

        ''' <summary>Entry for every key the grid or its editor receives; returns True when it was handled.</summary>
        Public Overridable Function ProcessKey(keys As KeyEventArgs) As Boolean Implements IGridBehavior.ProcessKey
            Return ProcessKeyDown(keys)
        End Function

        ''' <summary>Passes the key to the current row's behaviour.</summary>
        Public Overridable Function ProcessKeyDown(keys As KeyEventArgs) As Boolean
            If GridControl Is Nothing Then Return False
            Dim loBehavior As IGridBehavior = GetBehavior(If(GridControl.CurrentRow Is Nothing, GetType(GridViewDataRowInfo), GridControl.CurrentRow.GetType()))
            Return loBehavior IsNot Nothing AndAlso loBehavior.ProcessKey(keys)
        End Function

        Public Overridable Function OnMouseDown(e As MouseEventArgs) As Boolean Implements IGridBehavior.OnMouseDown
            If GridControl Is Nothing Then Return False
            Dim loRow As GridRowElement = GridControl.RowElementAt(e.Location)
            If loRow Is Nothing OrElse loRow.RowInfo Is Nothing Then Return False
            Dim loBehavior As IGridBehavior = GetBehavior(loRow.RowInfo.GetType())
            Return loBehavior IsNot Nothing AndAlso loBehavior.OnMouseDown(e)
        End Function
    End Class

    ''' <summary>How one kind of row answers keys and mouse presses.</summary>
    Public Class GridRowBehavior
        Implements IGridBehavior

        Private _GridViewElement As RadGridViewElement

        Public Sub Initialize(poGridViewElement As RadGridViewElement) Implements IGridBehavior.Initialize
            _GridViewElement = poGridViewElement
        End Sub

        Public ReadOnly Property GridViewElement As RadGridViewElement
            Get
                Return _GridViewElement
            End Get
        End Property

        Public ReadOnly Property GridControl As RadGridView
            Get
                Return If(_GridViewElement Is Nothing, Nothing, _GridViewElement._Grid)
            End Get
        End Property

        Public Function ProcessKey(keys As KeyEventArgs) As Boolean Implements IGridBehavior.ProcessKey
            Select Case keys.KeyCode
                Case System.Windows.Forms.Keys.Enter
                    Return ProcessEnterKey(keys)
                Case System.Windows.Forms.Keys.Tab
                    Return ProcessTabKey(keys)
                Case System.Windows.Forms.Keys.Escape
                    Return ProcessEscapeKey(keys)
                Case System.Windows.Forms.Keys.Up
                    Return ProcessUpKey(keys)
                Case System.Windows.Forms.Keys.Down
                    Return ProcessDownKey(keys)
                Case System.Windows.Forms.Keys.F2
                    Return GridControl.BeginEdit()
            End Select
            If GridControl.IsInEditMode Then Return False
            Select Case keys.KeyCode
                Case System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Right
                    Return GridControl.GridNavigator.SelectNextColumn(If(keys.KeyCode = System.Windows.Forms.Keys.Left, -1, 1))
                Case System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.PageDown
                    Dim liStep As Integer = Math.Max(1, GridControl.TableElement.VisualRows.Count - 2)
                    Return If(keys.KeyCode = System.Windows.Forms.Keys.PageUp, GridControl.GridNavigator.SelectPreviousRow(liStep), GridControl.GridNavigator.SelectNextRow(liStep))
                Case System.Windows.Forms.Keys.Home
                    Return GridControl.GridNavigator.SelectFirstRow()
                Case System.Windows.Forms.Keys.End
                    Return GridControl.GridNavigator.SelectLastRow()
                Case System.Windows.Forms.Keys.Delete
                    Return GridControl.DeleteSelectedRows()
                Case System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.V, System.Windows.Forms.Keys.X
                    If keys.Control Then Return GridControl.ProcessClipboardKey(keys.KeyCode)
            End Select
            Return False
        End Function

        Public Function OnMouseDown(e As MouseEventArgs) As Boolean Implements IGridBehavior.OnMouseDown
            If e.Button = MouseButtons.Left Then Return OnMouseDownLeft(e)
            Return False
        End Function

        ''' <summary>
        ''' Makes the pressed cell current (the row is validated first). A press on the cell that was already
        ''' current opens its editor; a press on a check box toggles it; a link raises HyperlinkOpening.
        ''' </summary>
        Protected Overridable Function OnMouseDownLeft(e As MouseEventArgs) As Boolean
            Dim loGrid As RadGridView = GridControl
            Dim loCell As GridDataCellElement = loGrid.DataCellElementAt(e.Location)
            Dim loRow As GridRowElement = GetRowAtPoint(e.Location)
            If loRow Is Nothing OrElse loRow.RowInfo Is Nothing Then Return False
            Dim loColumn As GridViewColumn = If(loCell Is Nothing, loGrid.CurrentColumn, loCell.ColumnInfo)
            Dim llWasCurrent As Boolean = loCell IsNot Nothing AndAlso loCell.IsCurrent
            If Not loGrid.SelectCell(loRow.RowInfo, loColumn, Control.ModifierKeys) Then Return True
            If loCell IsNot Nothing Then
                If TypeOf loColumn Is GridViewHyperlinkColumn AndAlso Not String.IsNullOrEmpty(loCell.Text) Then loGrid.OpenHyperlink(loRow.RowInfo, loColumn, loCell.Text)
                If TypeOf loColumn Is GridViewCheckBoxColumn Then
                    loGrid.ToggleCheckBox()
                ElseIf llWasCurrent AndAlso loGrid.BeginEditMode <> RadGridViewBeginEditMode.BeginEditProgrammatically Then
                    loGrid.BeginEdit()
                End If
            End If
            If loGrid.AllowRowReorder AndAlso TypeOf loRow Is GridDataRowElement Then loGrid.DragDropService.Start(New SnapshotDragItem(loRow))
            Return True
        End Function

        ''' <summary>The row element at poPoint (client coordinates of the grid).</summary>
        Protected Function GetRowAtPoint(poPoint As Point) As GridRowElement
            Return GridControl.RowElementAt(poPoint)
        End Function

        ''' <summary>Ends the edit, then moves as EnterKeyMode says (or opens the editor when there is no move).</summary>
        Protected Overridable Function ProcessEnterKey(keys As KeyEventArgs) As Boolean
            Dim loGrid As RadGridView = GridControl
            Dim llWasEditing As Boolean = loGrid.IsInEditMode
            If llWasEditing AndAlso Not loGrid.EndEdit() Then Return True
            Select Case loGrid.EnterKeyMode
                Case RadGridViewEnterKeyMode.EnterMovesToNextRow
                    loGrid.GridNavigator.SelectNextRow(1)
                Case RadGridViewEnterKeyMode.EnterMovesToNextCell
                    loGrid.GridNavigator.SelectNextColumn(1)
                Case Else
                    If Not llWasEditing Then loGrid.BeginEdit()
            End Select
            Return True
        End Function

        ''' <summary>Moves to the next (Shift: previous) cell, on to the next row after the last; an open editor follows.</summary>
        Protected Overridable Function ProcessTabKey(keys As KeyEventArgs) As Boolean
            Dim loGrid As RadGridView = GridControl
            Dim llWasEditing As Boolean = loGrid.IsInEditMode
            If llWasEditing AndAlso Not loGrid.EndEdit() Then Return True
            Dim liStep As Integer = If(keys.Shift, -1, 1)
            If Not loGrid.GridNavigator.SelectNextColumn(liStep) Then
                Dim llMoved As Boolean = If(keys.Shift, loGrid.GridNavigator.SelectPreviousRow(1), loGrid.GridNavigator.SelectNextRow(1))
                If Not llMoved Then Return False
                If keys.Shift Then loGrid.GridNavigator.SelectLastColumn() Else loGrid.GridNavigator.SelectFirstColumn()
            End If
            If llWasEditing Then loGrid.BeginEdit()
            Return True
        End Function

        ''' <summary>Closes the editor without keeping its value; on the new row a second Escape drops what was typed.</summary>
        Protected Overridable Function ProcessEscapeKey(keys As KeyEventArgs) As Boolean
            Dim loGrid As RadGridView = GridControl
            If loGrid.IsInEditMode Then Return loGrid.CancelEdit()
            Dim loNewRow As GridViewNewRowInfo = TryCast(loGrid.CurrentRow, GridViewNewRowInfo)
            If loNewRow Is Nothing OrElse Not loNewRow.IsInitialized Then Return False
            loNewRow.CancelAddNewRow()
            Return True
        End Function

        Protected Overridable Function ProcessUpKey(keys As KeyEventArgs) As Boolean
            If GridControl.IsInEditMode AndAlso Not GridControl.EndEdit() Then Return True
            Return GridControl.GridNavigator.SelectPreviousRow(1)
        End Function

        Protected Overridable Function ProcessDownKey(keys As KeyEventArgs) As Boolean
            If GridControl.IsInEditMode AndAlso Not GridControl.EndEdit() Then Return True
            Return GridControl.GridNavigator.SelectNextRow(1)
        End Function
    End Class

    Public Class GridDataRowBehavior
        Inherits GridRowBehavior
    End Class

    ''' <summary>The new row: Enter (and Tab from its last cell) adds what was typed as a row.</summary>
    Public Class GridNewRowBehavior
        Inherits GridDataRowBehavior

        ''' <summary>Ends the edit and adds the row; NewRowEnterKeyMode says where the current row goes then.</summary>
        Protected Overrides Function ProcessEnterKey(keys As KeyEventArgs) As Boolean
            Dim loGrid As RadGridView = GridControl
            If loGrid.IsInEditMode AndAlso Not loGrid.EndEdit() Then Return True
            If loGrid.NewRowEnterKeyMode = RadGridViewNewRowEnterKeyMode.EnterMovesToNextCell AndAlso loGrid.GridNavigator.SelectNextColumn(1) Then
                loGrid.BeginEdit()
                Return True
            End If
            loGrid.AddNewRowFromKeyboard()
            Return True
        End Function

        Protected Overrides Function ProcessTabKey(keys As KeyEventArgs) As Boolean
            Dim loGrid As RadGridView = GridControl
            Dim llWasEditing As Boolean = loGrid.IsInEditMode
            If llWasEditing AndAlso Not loGrid.EndEdit() Then Return True
            If loGrid.GridNavigator.SelectNextColumn(If(keys.Shift, -1, 1)) Then
                If llWasEditing Then loGrid.BeginEdit()
            ElseIf Not keys.Shift Then
                loGrid.AddNewRowFromKeyboard()
            End If
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Moves the current row and column. The order of rows is the new row (when shown) above the data rows.
    ''' Every move goes through the grid, so the row being left is validated first.
    ''' </summary>
    Public Class GridNavigator
        Private ReadOnly _Grid As RadGridView

        Friend Sub New(poGrid As RadGridView)
            _Grid = poGrid
        End Sub

        Private Function NavigationRows() As List(Of GridViewRowInfo)
            Dim loRows As New List(Of GridViewRowInfo)
            If _Grid.ShowsNewRow Then loRows.Add(_Grid.MasterView.TableAddNewRow)
            loRows.AddRange(_Grid.ChildRows)
            Return loRows
        End Function

        Private Function VisibleColumns() As List(Of GridViewDataColumn)
            Return _Grid.Columns.Where(Function(x) x.IsVisible).ToList()
        End Function

        Public Function SelectFirstRow() As Boolean
            Return _Grid.ChildRows.Count > 0 AndAlso Me.Select(_Grid.ChildRows(0), _Grid.CurrentColumn)
        End Function

        Public Function SelectLastRow() As Boolean
            Return _Grid.ChildRows.Count > 0 AndAlso Me.Select(_Grid.ChildRows(_Grid.ChildRows.Count - 1), _Grid.CurrentColumn)
        End Function

        Public Function SelectNextRow(Optional piStep As Integer = 1) As Boolean
            Return MoveRow(Math.Max(1, piStep))
        End Function

        Public Function SelectPreviousRow(Optional piStep As Integer = 1) As Boolean
            Return MoveRow(-Math.Max(1, piStep))
        End Function

        Private Function MoveRow(piStep As Integer) As Boolean
            Dim loRows As List(Of GridViewRowInfo) = NavigationRows()
            If loRows.Count = 0 Then Return False
            Dim liIndex As Integer = loRows.IndexOf(_Grid.CurrentRow)
            Dim liTarget As Integer = If(liIndex < 0, 0, Math.Max(0, Math.Min(loRows.Count - 1, liIndex + piStep)))
            If liTarget = liIndex Then Return False
            Return Me.Select(loRows(liTarget), _Grid.CurrentColumn)
        End Function

        Public Function SelectFirstColumn() As Boolean
            Dim loColumns As List(Of GridViewDataColumn) = VisibleColumns()
            Return loColumns.Count > 0 AndAlso Me.Select(_Grid.CurrentRow, loColumns(0))
        End Function

        Public Function SelectLastColumn() As Boolean
            Dim loColumns As List(Of GridViewDataColumn) = VisibleColumns()
            Return loColumns.Count > 0 AndAlso Me.Select(_Grid.CurrentRow, loColumns(loColumns.Count - 1))
        End Function

        ''' <summary>Moves piStep visible columns right (negative: left); False at the edge.</summary>
        Friend Function SelectNextColumn(piStep As Integer) As Boolean
            Dim loColumns As List(Of GridViewDataColumn) = VisibleColumns()
            Dim liIndex As Integer = loColumns.IndexOf(TryCast(_Grid.CurrentColumn, GridViewDataColumn)) + piStep
            If liIndex < 0 OrElse liIndex >= loColumns.Count Then Return False
            Return Me.Select(_Grid.CurrentRow, loColumns(liIndex))
        End Function

        ''' <summary>Makes poRow and poColumn current; False when the row being left does not validate.</summary>
        Public Function [Select](poRow As GridViewRowInfo, poColumn As GridViewColumn) As Boolean
            Return _Grid.SelectCell(poRow, poColumn, Keys.None)
        End Function

        Public Function IsFirstRow(poRow As GridViewRowInfo) As Boolean
            Return _Grid.ChildRows.Count > 0 AndAlso _Grid.ChildRows(0) Is poRow
        End Function

        Public Function IsLastRow(poRow As GridViewRowInfo) As Boolean
            Return _Grid.ChildRows.Count > 0 AndAlso _Grid.ChildRows(_Grid.ChildRows.Count - 1) Is poRow
        End Function

        Public Function IsLastColumn(poColumn As GridViewColumn) As Boolean
            Dim loColumns As List(Of GridViewDataColumn) = VisibleColumns()
            Return loColumns.Count > 0 AndAlso loColumns(loColumns.Count - 1) Is poColumn
        End Function
    End Class

End Namespace
