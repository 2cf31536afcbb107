Imports Telerik.WinControls.UI

''' <summary>
''' Editor element of R_GridViewCheckedComboBoxEditor: a drop-down list whose selected items together are the
''' value; CallTextChanged shows their texts as the editor's text.
''' </summary>
Public Class R_GridViewCheckedComboBoxEditorElement
    Inherits RadDropDownListEditorElement

    Public Sub CallTextChanged()
        Me.Text = String.Join("; ", ListElement.SelectedItems.Select(Function(loItem) loItem.Text))
    End Sub
End Class
