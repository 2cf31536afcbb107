' Stand-in for the grid's texts of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI.Localization).
Namespace Telerik.WinControls.UI.Localization

    ''' <summary>
    ''' The grid's texts by id (the new row's prompt, the context menu items). An application installs its own
    ''' subclass as LocalizationProvider(Of RadGridLocalizationProvider).CurrentProvider.
    ''' </summary>
    Public Class RadGridLocalizationProvider
        Inherits Telerik.WinControls.Localization.LocalizationProvider(Of RadGridLocalizationProvider)

        Friend Const AddNewRowString As String = "AddNewRowString"
        Friend Const CopyMenuItem As String = "CopyMenuItem"
        Friend Const CutMenuItem As String = "CutMenuItem"
        Friend Const PasteMenuItem As String = "PasteMenuItem"
        Friend Const ClearValueMenuItem As String = "ClearValueMenuItem"
        Friend Const DeleteRowMenuItem As String = "DeleteRowMenuItem"

        Public Overrides Function GetLocalizedString(id As String) As String
            Select Case id
                Case AddNewRowString
                    Return "Click here to add a new row"
                Case CopyMenuItem
                    Return "Copy"
                Case CutMenuItem
                    Return "Cut"
                Case PasteMenuItem
                    Return "Paste"
                Case ClearValueMenuItem
                    Return "Clear Value"
                Case DeleteRowMenuItem
                    Return "Delete Row"
            End Select
            Return MyBase.GetLocalizedString(id)
        End Function

        ''' <summary>The text for pcId from the installed provider.</summary>
        Friend Shared Function Text(pcId As String) As String
            Return CurrentProvider.GetLocalizedString(pcId)
        End Function
    End Class

End Namespace
