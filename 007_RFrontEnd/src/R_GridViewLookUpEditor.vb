' A grid browse editor whose element is an R_GridViewLookUpEditorElement, so its button asks the
' owning grid to open the lookup form.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Friend Class R_GridViewLookUpEditor
    Inherits GridBrowseEditor
#Region  "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Override"
    Protected Overrides Function CreateEditorElement() As RadElement
        Return New R_GridViewLookUpEditorElement()
    End Function
#End Region

End Class
