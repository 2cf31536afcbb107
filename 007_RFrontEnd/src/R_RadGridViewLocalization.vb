' Supplies Telerik grid texts from the R_FrontEnd_msgrsc resources for the current UI culture.
Imports R_Common

Class R_RadGridViewLocalization
    Inherits Telerik.WinControls.UI.Localization.RadGridLocalizationProvider
    Public Overrides Function GetLocalizedString(id As String) As String
        Dim oCultureInfo As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture

        ' Each grid id is looked up with a "Grid" prefix, so id X reads key GridX.
        Return R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Grid" + id, oCultureInfo, "R_FrontEnd_msgrsc")
    End Function
End Class
