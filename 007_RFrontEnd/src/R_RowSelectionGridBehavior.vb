' Changes a grid's data-row behaviour so that pressing the left mouse button on a row starts the
' grid's row drag-and-drop service. Normal mouse handling still runs afterwards.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Friend Class R_RowSelectionGridBehavior
    Inherits GridDataRowBehavior

    Protected Overrides Function OnMouseDownLeft(e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim rowElement As GridDataRowElement = DirectCast(Me.GetRowAtPoint(e.Location), GridDataRowElement)

        If Not IsNothing(rowElement) Then
            Dim rowDragDropService As RadGridViewDragDropService = DirectCast(Me.GridViewElement.GetService(Of RadDragDropService)(), RadGridViewDragDropService)
            rowDragDropService.Start(rowElement)
        End If

        ' The base handler still runs, so clicking still selects the row as usual.
        Return MyBase.OnMouseDownLeft(e)
    End Function

End Class
