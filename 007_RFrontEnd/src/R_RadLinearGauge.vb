' Linear gauge control that, once initialized, turns off the root element's default disabled
' painting, so that paint is not used when the gauge is disabled.
<Global.System.Drawing.ToolboxBitmap(GetType(Telerik.WinControls.UI.Gauges.RadLinearGauge))> _
Partial Public Class R_RadLinearGauge
    Inherits Telerik.WinControls.UI.Gauges.RadLinearGauge

    Private Sub R_RadLinearGauge_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        DirectCast(Me.RootElement, Telerik.WinControls.RadItem).UseDefaultDisabledPaint = False
    End Sub

End Class
