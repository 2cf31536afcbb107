' Commits a typed drop-down value by reusing a matching row of the given DataTable, or by adding
' the text as a new row so free text becomes a list entry. Option Compare Text makes the match
' case-insensitive.
Option Compare Text
Imports System.Data
Imports R_Common
Imports Telerik.WinControls.UI

Friend Class R_GridViewAutoCompleteEditor
    Inherits RadDropDownListEditor
    Private gcFieldName As String = ""
    Private goDataTable As DataTable = Nothing
#Region "CONSTRUCTOR"
    Public Sub New()
    End Sub

    Public Sub New(ByVal pcFieldName As String, ByVal poDataTable As DataTable)
        gcFieldName = pcFieldName
        goDataTable = poDataTable
    End Sub
#End Region

#Region "OVERRIDES"
    Public Overrides Function EndEdit() As Boolean
        Dim CBoxCellEl As GridComboBoxCellElement = TryCast(OwnerElement, GridComboBoxCellElement)
        ' Blank text skips both the lookup and the adding, and ends the edit unchanged.
        If (String.IsNullOrWhiteSpace(CType(EditorElement, RadDropDownListEditorElement).Text)) Then
            Return MyBase.EndEdit()
        End If
        With goDataTable
            Dim ldrTemp As DataRow
            For i As Integer = 0 To .Rows.Count - 1
                ' Example: with a row holding Jakarta, typing jakarta matches and the cell gets
                ' Jakarta.
                If .Rows(i).Item(gcFieldName).ToString = CType(EditorElement, RadDropDownListEditorElement).Text Then
                    CBoxCellEl.Value = .Rows(i).Item(gcFieldName)
                    Return MyBase.EndEdit()
                End If
            Next

            ldrTemp = .NewRow()
            ldrTemp(gcFieldName) = CType(EditorElement, RadDropDownListEditorElement).Text
            .Rows.Add(ldrTemp)
            ' AcceptChanges commits every pending change in the table, so the new row is marked
            ' unchanged rather than as an insert.
            .AcceptChanges()
            CBoxCellEl.Value = ldrTemp(gcFieldName)
        End With

        Return MyBase.EndEdit()
    End Function
#End Region
End Class
