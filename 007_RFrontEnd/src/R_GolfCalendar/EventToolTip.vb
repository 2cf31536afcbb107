Namespace R_GolfCalendar
''' <summary>
''' Small tip that R_CalendarStatus lays over its month view. The calendar sets
''' EventToolTipText, sizes the tip with CalculateSize, places it with Location and shows it with
''' ShouldRender and Visible.
''' </summary>
Friend Class EventToolTip
    Inherits Control

    Private Const MARGIN_SIZE As Integer = 4

    Private _EventToolTipText As String = ""
    Private _ShouldRender As Boolean

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        BackColor = SystemColors.Info
        ForeColor = SystemColors.InfoText
    End Sub

#Region "Properties"
    ''' <summary>
    ''' False while the calendar moves the tip; the text is drawn again once it is set to True.
    ''' </summary>
    Public Property ShouldRender As Boolean
        Get
            Return _ShouldRender
        End Get
        Set(value As Boolean)
            _ShouldRender = value
            Invalidate()
        End Set
    End Property

    Public Property EventToolTipText As String
        Get
            Return _EventToolTipText
        End Get
        Set(value As String)
            _EventToolTipText = If(value, "")
            Invalidate()
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Fits the tip to EventToolTipText (all of its lines) plus a 4-pixel margin on each side and
    ''' returns the new size.
    ''' </summary>
    Public Function CalculateSize() As Size
        Dim loTextSize As Size = TextRenderer.MeasureText(_EventToolTipText, Font)

        Size = New Size(loTextSize.Width + MARGIN_SIZE * 2, loTextSize.Height + MARGIN_SIZE * 2)
        Return Size
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        If Not _ShouldRender Then
            Return
        End If

        e.Graphics.DrawRectangle(SystemPens.InfoText, 0, 0, Width - 1, Height - 1)
        TextRenderer.DrawText(e.Graphics, _EventToolTipText, Font, New Point(MARGIN_SIZE, MARGIN_SIZE), ForeColor)
    End Sub
#End Region
End Class
End Namespace
