Imports Telerik.WinForms.Documents.UI.Extensibility

''' <summary>
''' The library's selection mini tool bar for R_RadRichTextEditor: the R_MiniToolBarBase popup, shown beside a
''' selection and hidden again by the editor.
''' </summary>
Public Class R_SelectionMiniToolBar
    Inherits R_MiniToolBarBase
    Implements ISelectionMiniToolBar

    Public Sub ShowMiniToolBar(ByVal poLocation As Telerik.WinControls.RichTextEditor.UI.Point, ByVal poRichTextBox As Telerik.WinForms.RichTextEditor.RadRichTextBox) Implements ISelectionMiniToolBar.ShowMiniToolBar
        ShowPopup(poLocation, poRichTextBox)
    End Sub

    Public Sub HideMiniToolBar() Implements ISelectionMiniToolBar.HideMiniToolBar
        HidePopup()
    End Sub
End Class
