' Pressing the left button over a data row starts the grid's drag-drop service for that row; the
' base behavior then handles the press as usual.
Imports System.Windows.Forms
Imports Telerik.WinControls.UI

Public Class R_DragDropGridDataRowBehavior
    Inherits GridDataRowBehavior
    Protected Overrides Function OnMouseDownLeft(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        ' TryCast gives Nothing when the point is not over a data row element, so only data rows
        ' start a drag.
        Dim row As GridDataRowElement = TryCast(Me.GetRowAtPoint(e.Location), GridDataRowElement)

        If row IsNot Nothing Then
            Dim service As RadGridViewDragDropService = Me.GridViewElement.GetService(Of RadGridViewDragDropService)()
            service.Start(row)
        End If

        Return MyBase.OnMouseDownLeft(e)
    End Function

End Class
