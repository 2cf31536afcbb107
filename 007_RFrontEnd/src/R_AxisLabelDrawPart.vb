Imports Telerik.WinControls.UI

''' <summary>
''' Axis-label draw part of R_CartesianRenderer, which builds the chart's draw parts itself.
''' </summary>
Public Class R_AxisLabelDrawPart
    Inherits AxisLabelDrawPart

    Public Sub New(ByVal poAxis As Axis, ByVal poRenderer As IChartRenderer)
        MyBase.New(poAxis, poRenderer)
    End Sub
End Class
