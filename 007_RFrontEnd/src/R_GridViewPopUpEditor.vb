' A grid browse editor whose element is an R_GridViewPopUpEditorElement, so its button asks the
' owning grid to open the pop-up form.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Public Class R_GridViewPopUpEditor
    Inherits GridBrowseEditor
#Region "constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Overrides"
    Protected Overrides Function CreateEditorElement() As RadElement
        Return New R_GridViewPopUpEditorElement()
    End Function
#End Region

End Class
