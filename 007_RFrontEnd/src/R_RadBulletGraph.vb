' Subclasses the Telerik bullet graph and, once initialized, turns off the root element's default
' disabled-state painting.
Imports Telerik.WinControls

<ToolboxBitmap(GetType(Telerik.WinControls.UI.Gauges.RadBulletGraph))>
Public Class R_RadBulletGraph
    Inherits Telerik.WinControls.UI.Gauges.RadBulletGraph

    Public Sub New()
        MyBase.New()

    End Sub

    'Add for bug MD4-152
    Private Sub R_RadBulletGraph_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.RootElement.UseDefaultDisabledPaint = False
    End Sub
End Class
