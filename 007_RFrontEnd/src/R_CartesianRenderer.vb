' Renderer that lets the base build its draw parts and then replaces each bar series part with
' R_BarSeriesDrawPart for the same series. For each axis, in render order, it adds an axis part,
' an R_AxisLabelDrawPart and a title part.
Imports Telerik.WinControls.UI

Public Class R_CartesianRenderer
	Inherits CartesianRenderer

	Public Sub New(ByVal loArea As CartesianArea)
		MyBase.New(loArea)
	End Sub

	Protected Overloads Overrides Sub Initialize()
		MyBase.Initialize()

		For liCounter As Integer = 0 To DrawParts.Count - 1
			Dim loBarSeriesDrawPart As BarSeriesDrawPart = TryCast(DrawParts(liCounter), BarSeriesDrawPart)

			If Not loBarSeriesDrawPart Is Nothing Then
				' Assigning by index keeps the replacement at the same position in DrawParts as
				' the part it replaces.
				DrawParts(liCounter) = New R_BarSeriesDrawPart(CType(loBarSeriesDrawPart.Element, BarSeries), Me)
			End If
		Next
	End Sub

	Protected Overrides Sub InitializeAxes()
		Dim axisEnumerator As IEnumerator(Of Axis) = CType(Area, ChartArea).Axes.GetRenderEnumerator()

		While axisEnumerator.MoveNext()
			DrawParts.Add(New CartesianAxisDrawPart(CType(axisEnumerator.Current, CartesianAxis), Me))
			DrawParts.Add(New R_AxisLabelDrawPart(axisEnumerator.Current, Me))
			DrawParts.Add(New AxisTitleDrawPart(axisEnumerator.Current, Me))
		End While
	End Sub
End Class
