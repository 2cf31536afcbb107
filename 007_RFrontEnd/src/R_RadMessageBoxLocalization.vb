''' <summary>
''' Supplies Telerik message box texts from the R_FrontEnd_msgrsc resources, looking up each id with
''' a "Msg" prefix in the current thread's UI culture.
''' </summary>
Class R_RadMessageBoxLocalization
    Inherits Telerik.WinControls.RadMessageLocalizationProvider

    Public Overrides Function GetLocalizedString(id As String) As String
        Dim oCultureInfo As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture

        Return R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Msg" + id, oCultureInfo, "R_FrontEnd_msgrsc")
    End Function
End Class
