' Defines an event type that shows reserved and available counts, a comparer for ordering events,
' a four-sided margin holder, and a factory for rounded-rectangle outlines. StatusEvent computes
' its text and flags in getters rather than storing them. EventComparer orders any IEvent, SeqNo
' first. RoundedRectangle walks the rectangle clockwise, drawing each corner either as an arc or
' as a square joint. No state is shared between these types.
Namespace R_GolfCalendar
	Public Class R_NoteDTO
        Public Property NoteDate As Integer
        Public Property NoteText As String
	End Class

	''' <summary>
	''' Display defaults are a white background, bold black Arial 10 text and SeqNo 99.
	''' </summary>
	Public Class StatusEvent
		Implements IEvent

		Public Property EventDate As Date Implements IEvent.EventDate
		Public Property EventColor As Color = Color.FromArgb(255, 255, 255) Implements IEvent.EventColor
		Public Property EventFont As Font = New Font("Arial", 10, FontStyle.Bold) Implements IEvent.EventFont
		Public Property EventTextColor As Color = Color.FromArgb(0, 0, 0) Implements IEvent.EventTextColor
		''' <summary>
		''' EventComparer compares SeqNo before anything else, so the default of 99 places these
		''' events after any with a lower SeqNo.
		''' </summary>
		Public Property SeqNo As Integer = 99 Implements IEvent.SeqNo
		Public Property TooltipEnabled As Boolean = False Implements IEvent.TooltipEnabled

		Public Property Reserved As Integer
		Public Property Available As Integer

		''' <summary>
		''' The copy shares the same Font object. Assigning EventText has no effect here because
		''' that property's setter discards its value.
		''' </summary>
		Public Function Clone() As IEvent Implements IEvent.Clone
			Return New StatusEvent() With {
				.EventDate = Me.EventDate,
				.EventColor = Me.EventColor,
				.EventFont = Me.EventFont,
				.EventText = Me.EventText,
				.EventTextColor = Me.EventTextColor,
				.SeqNo = Me.SeqNo,
				.TooltipEnabled = Me.TooltipEnabled
			}
		End Function

		''' <summary>
		''' The text is rebuilt on every read, so Reserved 3 and Available 10 give "3 / 10". Any
		''' assigned value is ignored.
		''' </summary>
		Public Property EventText As String Implements IEvent.EventText
			Get
				Return Reserved.ToString + " / " + Available.ToString
			End Get
			Set(value As String)
			End Set
		End Property

		Public ReadOnly Property Percentage As Integer
			Get
				' A zero or negative value on either side returns 0, which also avoids dividing by
				' zero.
				If Available <= 0 OrElse Reserved <= 0 Then Return 0

				' The "/" operator yields a Double, and CInt rounds to the nearest integer with
				' ties going to even. For example, 1 of 3 gives 33, 2 of 3 gives 67 and 1 of 8
				' gives 12.
				Return CInt((Reserved * 100) / Available)
			End Get
		End Property

        ''' <summary>
        ''' This property and IsStatusEvent always read True, and their setters ignore assignments.
        ''' </summary>
        Public Property ReadOnlyEvent As Boolean Implements IEvent.ReadOnlyEvent
            Get
                Return True
            End Get
            Set
            End Set
        End Property

        Public Property IsStatusEvent As Boolean Implements IEvent.IsStatusEvent
            Get
                Return True
            End Get
            Set
            End Set
        End Property
	End Class

    Friend Class EventComparer
        Implements IComparer(Of IEvent)

        ''' <summary>
        ''' Ties on SeqNo fall through to the date parts in turn.
        ''' </summary>
        Public Function Compare(ByVal x As IEvent, ByVal y As IEvent) As Integer Implements IComparer(Of IEvent).Compare
            Dim value As Integer = 0
            value = x.SeqNo.CompareTo(y.SeqNo)
            If value = 0 Then
                ' Day is compared before month and year. With equal SeqNo, 1 Feb therefore sorts
                ' before 2 Jan, and a later year only matters when day and month match.
                value = x.EventDate.Day.CompareTo(y.EventDate.Day)
                If value = 0 Then
                    value = x.EventDate.Month.CompareTo(y.EventDate.Month)
                    If value = 0 Then
                        value = x.EventDate.Year.CompareTo(y.EventDate.Year)
                        If value = 0 Then
                            value = x.EventDate.Hour.CompareTo(y.EventDate.Hour)
                            If value = 0 Then
                                value = x.EventDate.Minute.CompareTo(y.EventDate.Minute)
                                If value = 0 Then
                                    value = x.SeqNo.CompareTo(y.SeqNo)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return value
        End Function

    End Class

	''' <summary>
	''' Holds four independent side values with no checks, so negative values are accepted.
	''' </summary>
	Friend Class Margin

		Private m_Left As Integer
		Private m_Right As Integer
		Private m_Top As Integer
		Private m_Bottom As Integer

		Public Property Left() As Integer
			Get
				Return m_Left
			End Get
			Set(ByVal value As Integer)
				m_Left = value
			End Set
		End Property

		Public Property Right() As Integer
			Get
				Return m_Right
			End Get
			Set(ByVal value As Integer)
				m_Right = value
			End Set
		End Property
		Public Property Top() As Integer
			Get
				Return m_Top
			End Get
			Set(ByVal value As Integer)
				m_Top = value
			End Set
		End Property

		Public Property Bottom() As Integer
			Get
				Return m_Bottom
			End Get
			Set(ByVal value As Integer)
				m_Bottom = value
			End Set
		End Property

	End Class


	''' <summary>
	''' The class has only shared factory methods, and MustInherit keeps it from being instantiated.
	''' </summary>
	Friend MustInherit Class RoundedRectangle
		''' <summary>
		''' Corner flags combine with Or. For example, TopLeft Or TopRight (3) rounds only the top
		''' corners.
		''' </summary>
		<Flags()> _
		Public Enum RectangleCorners
			None = 0
			TopLeft = 1
			TopRight = 2
			BottomLeft = 4
			BottomRight = 8
			All = TopLeft Or TopRight Or BottomLeft Or BottomRight
		End Enum

		''' <summary>
		''' With x=0, y=0, width=100, height=50 and radius=5, the derived points are xr=5, xwr=95,
		''' yr=5 and yhr=45. The arcs sit in 10x10 squares at (0,0), (90,0), (90,40) and (0,40). The
		''' caller owns, and should dispose, the returned path.
		''' </summary>
		Public Shared Function Create(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer, ByVal corners As RectangleCorners) As System.Drawing.Drawing2D.GraphicsPath

			Dim xw As Integer = x + width
			Dim yh As Integer = y + height
			Dim xwr As Integer = xw - radius
			Dim yhr As Integer = yh - radius
			Dim xr As Integer = x + radius
			Dim yr As Integer = y + radius
			' The arc's bounding square has sides of twice the radius, so each arc spans exactly
			' radius along both edges.
			Dim r2 As Integer = radius * 2
			Dim xwr2 As Integer = xw - r2
			Dim yhr2 As Integer = yh - r2

			Dim rect As New System.Drawing.Drawing2D.GraphicsPath

			rect.StartFigure()

			' A corner counts as set only when its own bit is present in the corners mask.
			If (RectangleCorners.TopLeft And corners) = RectangleCorners.TopLeft Then
				rect.AddArc(x, y, r2, r2, 180, 90)
			Else
				' A square corner is built from two lines through the corner point. They start and
				' end at the same points an arc would, so the straight edges join the same way
				' either way.
				rect.AddLine(x, yr, x, y)
				rect.AddLine(x, y, xr, y)
			End If

			' The straight edges always run between the radius offsets, whatever the corner style.
			rect.AddLine(xr, y, xwr, y)

			If (RectangleCorners.TopRight And corners) = RectangleCorners.TopRight Then
				rect.AddArc(xwr2, y, r2, r2, 270, 90)
			Else
				rect.AddLine(xwr, y, xw, y)
				rect.AddLine(xw, y, xw, yr)
			End If

			rect.AddLine(xw, yr, xw, yhr)

			If (RectangleCorners.BottomRight And corners) = RectangleCorners.BottomRight Then
				rect.AddArc(xwr2, yhr2, r2, r2, 0, 90)
			Else
				rect.AddLine(xw, yhr, xw, yh)
				rect.AddLine(xw, yh, xwr, yh)
			End If

			rect.AddLine(xwr, yh, xr, yh)

			If (RectangleCorners.BottomLeft And corners) = RectangleCorners.BottomLeft Then
				rect.AddArc(x, yhr2, r2, r2, 90, 90)
			Else
				rect.AddLine(xr, yh, x, yh)
				rect.AddLine(x, yh, x, yhr)
			End If

			rect.AddLine(x, yhr, x, yr)

			' CloseFigure joins the last point, (x, yr), back to the figure's start.
			rect.CloseFigure()

			Return rect
		End Function

		Public Shared Function Create(ByVal rect As Rectangle, ByVal radius As Integer, ByVal c As RectangleCorners) As System.Drawing.Drawing2D.GraphicsPath
			Return Create(rect.X, rect.Y, rect.Width, rect.Height, radius, c)
		End Function

		''' <summary>
		''' Passing no corners mask rounds all four corners.
		''' </summary>
		Public Shared Function Create(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
			Return Create(x, y, width, height, radius, RectangleCorners.All)
		End Function

		Public Shared Function Create(ByVal rect As Rectangle, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
			Return Create(rect.X, rect.Y, rect.Width, rect.Height, radius)
		End Function

		''' <summary>
		''' Passing no radius uses a default of 5.
		''' </summary>
		Public Shared Function Create(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Drawing2D.GraphicsPath
			Return Create(x, y, width, height, 5)
		End Function

		Public Shared Function Create(ByVal rect As Rectangle) As System.Drawing.Drawing2D.GraphicsPath
			Return Create(rect.X, rect.Y, rect.Width, rect.Height)
		End Function

	End Class
End Namespace
