' Handles the Tab key for existing rows and for the new row of an R_RadGridView. On a data row in
' Edit mode, Tab moves to the next editable cell to the right. When no such cell exists, it ends
' the edit and runs RowValidating, then RowValidated. On the new row in Add mode, Tab opens the
' editor and moves to the next editable visible column. When none is left, it ends the edit and
' returns to R_FocusedColumn. The grid's R_DataAdded flag links the two: Enter clears it, and Tab,
' when it is set, jumps to the first column of the last row.
Imports System.Windows.Forms
Imports Telerik.WinControls.UI

Friend Class R_GridDataRowBehavior
    Inherits GridDataRowBehavior

    Protected Overloads Overrides Function ProcessTabKey(keys As KeyEventArgs) As Boolean
        If keys.KeyData = System.Windows.Forms.Keys.Tab AndAlso GridControl.IsInEditMode = True AndAlso DirectCast(GridControl, R_RadGridView).R_GridMode = R_eGridMode.Edit Then
            If GridControl.GridNavigator.IsLastRow(GridControl.CurrentRow) AndAlso GridControl.GridNavigator.IsLastColumn(GridControl.CurrentColumn) Then
                ' On the last cell of the last row, the key is only marked as handled, so the
                ' current cell does not move.
                Return True
            Else
                Dim idx As Integer = GridControl.CurrentColumn.Index
                Dim ndx As Integer
                ' Example: with the current column at index 2 of 5 columns, cells 3 and 4 are
                ' checked, and the first one that is not read-only becomes current. Hidden columns
                ' are not skipped here, unlike in the new-row behavior.
                For ndx = idx + 1 To GridControl.Columns.Count - 1
                    If GridControl.CurrentRow.Cells(ndx).ReadOnly = False Then
                        GridControl.Columns(ndx).IsCurrent = True
                        Return True
                    End If
                Next
                ' No editable cell is left to the right, so the row is committed and validated
                ' while the current cell stays where it is.
                Dim loRowValidatingEventArgs As New RowValidatingEventArgs(GridControl.CurrentRow)
                Dim loRowValidatedEventArgs As New RowValidatedEventArgs(GridControl.CurrentRow)
                GridControl.EndEdit()

                GridControl.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatingEventArgs)(EventDispatcher.RowValidating, GridControl, loRowValidatingEventArgs)

                If loRowValidatingEventArgs.Cancel = False Then
                    GridControl.MasterTemplate.EventDispatcher.RaiseEvent(Of RowValidatedEventArgs)(EventDispatcher.RowValidated, GridControl, loRowValidatedEventArgs)
                    GridControl.CurrentRow.InvalidateRow()
                End If

                ' Tab counts as handled even if validation was cancelled.
                Return True
            End If
        End If
        'Bisa dilanjutkan untuk yang selain ADD & EDIT
        Return MyBase.ProcessTabKey(keys)
    End Function
End Class


Friend Class R_GridNewRowBehavior
    Inherits GridNewRowBehavior

    Protected Overrides Function ProcessEnterKey(keys As KeyEventArgs) As Boolean
        Dim lReturn As Boolean
        ' Base Enter handling runs first. R_DataAdded is cleared afterwards, so a later Tab does
        ' not run the jump-to-last-row step for this addition.
        lReturn = MyBase.ProcessEnterKey(keys)
        DirectCast(GridControl, R_RadGridView).R_DataAdded = False

        Return lReturn
    End Function

    Protected Overloads Overrides Function ProcessTabKey(keys As KeyEventArgs) As Boolean
        If keys.KeyData = System.Windows.Forms.Keys.Tab AndAlso DirectCast(GridControl, R_RadGridView).R_GridMode = R_eGridMode.Add Then
            If GridControl.Focused Then
                ' The editor is opened only when the grid itself has focus.
                GridControl.BeginEdit()
            End If
            Dim idx As Integer = GridControl.CurrentColumn.Index
            ' Example: current column 1 of 4, column 2 read-only, column 3 hidden: no column
            ' qualifies, so the code falls through to EndEdit.
            For ndx = idx + 1 To GridControl.Columns.Count - 1
                If GridControl.CurrentRow.Cells(ndx).ReadOnly = False Then
                    If GridControl.Columns(ndx).IsVisible = True Then
                        GridControl.Columns(ndx).IsCurrent = True
                        Return True
                    End If
                End If
            Next
            GridControl.EndEdit()

            ' The selection returns to R_FocusedColumn on the same row only while the current row
            ' is still the new row and a focused column is set.
            If TypeOf GridControl.CurrentRow Is GridViewNewRowInfo AndAlso DirectCast(GridControl, R_RadGridView).R_FocusedColumn IsNot Nothing Then
                GridControl.GridNavigator.Select(GridControl.CurrentRow, CType(DirectCast(GridControl, R_RadGridView).R_FocusedColumn, GridViewColumn))
            End If
        End If

        ' This check sits outside the Add-mode test, so it runs for any Tab. Rows.Last() needs at
        ' least one row.
        If DirectCast(GridControl, R_RadGridView).R_DataAdded Then
            DirectCast(GridControl, R_RadGridView).R_DataAdded = False
            GridControl.TableElement.ScrollToRow(GridControl.Rows.Last())
            GridControl.GridNavigator.SelectLastRow()
            GridControl.GridNavigator.SelectFirstColumn()
        End If
        ' Always returns False and never calls the base ProcessTabKey, even after moving the
        ' current column.
        Return False
    End Function
End Class
