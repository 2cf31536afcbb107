' Grid keyboard handling that depends on the R_RadGridView mode. In Edit mode, Tab on the last
' cell of the last row, or Enter anywhere on the last row, ends the edit and raises RowValidating.
' RowValidated is raised and the row repainted only if no handler cancels. In Add mode, Enter
' outside an edit starts one. In Normal mode, Ctrl+X is swallowed. Every other key is passed on to
' the base behavior.
Imports System.Windows.Forms
Imports Telerik.WinControls.UI

Friend Class R_BaseGridBehavior
    Inherits BaseGridBehavior
    Public Overrides Function ProcessKey(ByVal keys As System.Windows.Forms.KeyEventArgs) As Boolean
        If keys.KeyData = System.Windows.Forms.Keys.Tab Then
            ' DirectCast assumes the grid is an R_RadGridView and throws otherwise; AndAlso means
            ' the cast is only tried while a cell is being edited.
            If GridControl.IsInEditMode AndAlso DirectCast(GridControl, R_RadGridView).R_GridMode = R_eGridMode.Edit Then
                If GridControl.GridNavigator.IsLastRow(GridControl.CurrentRow) AndAlso GridControl.GridNavigator.IsLastColumn(GridControl.CurrentColumn) Then
                    ' Both argument objects are built before EndEdit, so they refer to the row
                    ' that is current at the moment Tab is pressed.
                    Dim loRowValidatingEventArgs As New RowValidatingEventArgs(GridControl.CurrentRow)
                    Dim loRowValidatedEventArgs As New RowValidatedEventArgs(GridControl.CurrentRow)
                    GridControl.EndEdit()

                    ' A handler that sets Cancel stops both RowValidated and the repaint, but the
                    ' Tab is still passed to the base behavior below.
                    GridControl.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatingEventArgs)(EventDispatcher.RowValidating, GridControl, loRowValidatingEventArgs)

                    If loRowValidatingEventArgs.Cancel = False Then
                        GridControl.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatedEventArgs)(EventDispatcher.RowValidated, GridControl, loRowValidatedEventArgs)
                        GridControl.CurrentRow.InvalidateRow()
                    End If

                End If
            End If
        End If

        ' keys.Control is true for any Ctrl combination, but only X returns True; that marks the
        ' key as handled so the base never processes Ctrl+X in Normal mode.
        If keys.Control AndAlso DirectCast(GridControl, R_RadGridView).R_GridMode = R_eGridMode.Normal Then
            If keys.KeyCode = System.Windows.Forms.Keys.X Then
                Return True
            End If
        End If

        Return MyBase.ProcessKey(keys)
    End Function

    Public Overrides Function ProcessKeyDown(keys As KeyEventArgs) As Boolean
        ' Unlike the Tab path, EndEdit runs before the last-row check, and any column of the last
        ' row qualifies.
        If keys.KeyData = System.Windows.Forms.Keys.Enter AndAlso DirectCast(GridControl, R_RadGridView).R_GridMode = R_eGridMode.Edit Then
            If GridControl.IsInEditMode Then
                GridControl.EndEdit()
                If GridControl.GridNavigator.IsLastRow(GridControl.CurrentRow) Then
                    Dim loRowValidatingEventArgs As New RowValidatingEventArgs(GridControl.CurrentRow)
                    Dim loRowValidatedEventArgs As New RowValidatedEventArgs(GridControl.CurrentRow)
                    GridControl.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatingEventArgs)(EventDispatcher.RowValidating, GridControl, loRowValidatingEventArgs)

                    If loRowValidatingEventArgs.Cancel = False Then
                        GridControl.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatedEventArgs)(EventDispatcher.RowValidated, GridControl, loRowValidatedEventArgs)
                        GridControl.CurrentRow.InvalidateRow()
                    End If
                End If
            End If
        ElseIf keys.KeyData = System.Windows.Forms.Keys.Enter AndAlso DirectCast(GridControl, R_RadGridView).R_GridMode = R_eGridMode.Add AndAlso GridControl.IsInEditMode = False Then
            If Not GridControl.CurrentColumn.ReadOnly Then
            End If
            ' In Add mode, Enter on a cell that is not being edited opens its editor.
            GridControl.BeginEdit()
        End If

        ' The base still processes Enter after the edit and validation steps above.
        Return MyBase.ProcessKeyDown(keys)
    End Function
End Class
