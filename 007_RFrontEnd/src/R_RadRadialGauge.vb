' Radial gauge that switches off its root element's default disabled painting once initialized, so
' a disabled gauge is drawn without that default disabled look.
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Gauges
Imports Telerik.WinControls.Primitives

<ToolboxBitmap(GetType(RadRadialGauge))> _
Public Class R_RadRadialGauge
    Inherits Telerik.WinControls.UI.Gauges.RadRadialGauge

    Public Sub New()
    End Sub

    Private Sub R_RadRadialGauge_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        'End bug disable control (gauge) 
        Me.RootElement.UseDefaultDisabledPaint = False
    End Sub
End Class
