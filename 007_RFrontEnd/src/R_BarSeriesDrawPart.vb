' Draws a bar series clipped to its chart area's plot rectangle. Reflection reaches the series'
' non-public "area" field and that area's non-public GetCartesianClipRect method, and the
' resulting rectangle becomes the Graphics clip while the base DrawSeriesParts runs. Afterwards
' the saved clip and graphics state are put back.
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports Telerik.WinControls.UI

Public Class R_BarSeriesDrawPart
    Inherits BarSeriesDrawPart
  
    Public Sub New(ByVal loSeries As BarSeries, ByVal loRenderer As IChartRenderer)
        MyBase.New(loSeries, loRenderer)
    End Sub

    Public Overloads Overrides Sub Draw()
        If Not IsElementValid() Then
            Return
        End If

        Dim g As Graphics = CType(Renderer.Surface, Graphics)
        ' State and clip are captured before any change, so the surface is handed on unchanged to
        ' the draw parts that follow.
        Dim gState As GraphicsState = g.Save()
        Dim oldClip As Region = g.Clip
        Dim areaLocal As CartesianSeries = CType(Element, CartesianSeries)

        If areaLocal IsNot Nothing Then
            Dim fieldInfo As FieldInfo = areaLocal.GetType().GetField("area", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim area As CartesianArea = CType(fieldInfo.GetValue(areaLocal), CartesianArea)
            Dim methodInfo As MethodInfo = area.GetType().GetMethod("GetCartesianClipRect", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim treint As Object
            methodInfo.Invoke(area, Nothing)
            treint = methodInfo.Invoke(area, Nothing)
            Dim rectangle As RectangleF = CType(treint, RectangleF)
            Using clipRegion As New Region(rectangle)
                g.Clip = clipRegion
            End Using
        End If
        DrawSeriesParts()
        g.Clip = oldClip
        oldClip.Dispose()
        g.Restore(gState)
    End Sub
End Class
