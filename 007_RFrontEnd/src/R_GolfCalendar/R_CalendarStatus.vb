' Draws a scrollable month calendar as a user control and handles mouse input on it. Data arrives
' through events: after EndInit, or after R_Refresh, the control raises R_LoadAvailableColors and
' then R_LoadData, and the host fills the lists it is given. _OnLoadData turns the availability
' and note records into _events. RenderMonthCalendar draws the grid, events and headers into a
' bitmap, and records the day positions and event hit areas that the mouse handlers read. A
' right-click stores the chosen event in _clickedEvent, and the note menu item then edits it
' through a dialog and raises R_NoteUpdated.
Imports R_Common.Constants
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Threading

Namespace R_GolfCalendar
Public Class R_CalendarStatus
    Inherits UserControl
    Implements ISupportInitialize

    ''' <summary>
    ''' Handlers must fill the lists they are given in place, because the control keeps and reads
    ''' those same instances. pcPeriod is "yyyyMM"; the holiday, availability and note lists are
    ''' emptied just before this is raised.
    ''' </summary>
    Public Event R_LoadData(pcPeriod As String, poHolidays As List(Of R_HolidayDTO), poAvailable As List(Of R_AvailableDTO), _
                            poNotes As List(Of R_NoteDTO), poFlags As List(Of R_FlagDTO))
    ''' <summary>
    ''' Raised before each data load so a handler can fill the occupancy-to-color thresholds that
    ''' RenderMonthCalendar uses to color status events.
    ''' </summary>
    Public Event R_LoadAvailableColors(poAvailableColors As List(Of R_AvailableColorDTO))
    ''' <summary>
    ''' Carries the clicked day as "yyyyMMdd". It is raised only for days inside the active window
    ''' that carry no day-off or full-maintenance flag.
    ''' </summary>
    Public Event R_DoubleClick(pcDate_ISO_Format As String)
    ''' <summary>
    ''' Carries the note's date as "yyyyMMdd" and its trimmed text after the note dialog is
    ''' confirmed.
    ''' </summary>
    Public Event R_NoteUpdated(pcDate_ISO_Format As String, pcNote As String)

    ''' <summary>
    ''' Blank border in pixels around the grid. The layout math also subtracts 40 (both margins) and
    ''' uses 20 directly.
    ''' </summary>
    Const MARGIN_SIZE As Integer = 20

    ''' <summary>
    ''' First day of the displayed month. Layout and event filtering use only its Year and Month.
    ''' </summary>
    Private _calendarDate As DateTime
    ''' <summary>
    ''' Start of the active window. Days before this date, or more than _ActiveDays after it, are
    ''' greyed and ignore double-click and right-click.
    ''' </summary>
    Private _CutOffDate As DateTime
    ''' <summary>
    ''' Length in days of the active window counted from _CutOffDate. The window is inclusive, so 30
    ''' covers 31 calendar days.
    ''' </summary>
    Private _ActiveDays As Integer
    Private _dayOfWeekFont As Font
    Private _daysFont As Font
    Private _CutOffDateFont As Font
    Private _dateHeaderFont As Font
    Private _showArrowControls As Boolean
    Private _showDateInHeader As Boolean
    ''' <summary>
    ''' Set while the tooltip is being moved, so that CalendarPaint skips the full redraw that the
    ''' tooltip's changes can trigger.
    ''' </summary>
    Private _showingToolTip As Boolean

    ''' <summary>
    ''' The three _Last fields are layout values cached by the last paint. The mouse handlers use
    ''' them to rebuild each day's hit rectangle from _calendarDays.
    ''' </summary>
    Private _LastCellWidth As Integer
    Private _LastCellHeight As Integer
    Private _LastDateHeight As Integer
    ''' <summary>
    ''' Stays False until EndInit has done the first load. Until then the property setters store
    ''' values without repainting, and R_Refresh does nothing.
    ''' </summary>
    Private _FirstLoad As Boolean

    ''' <summary>
    ''' The event picked by the last right-click, or a new blank note when that day has no editable
    ''' event. _miNote_Click consumes it and resets it to Nothing.
    ''' </summary>
    Private _clickedEvent As CalendarEvent

    ''' <summary>
    ''' Every IEvent for the loaded month. RenderMonthCalendar draws from this list, and
    ''' _OnLoadData, R_UpdateNote and R_UpdateAvailable rebuild or edit it.
    ''' </summary>
    Private ReadOnly _events As List(Of IEvent)
    ''' <summary>
    ''' Maps each day number of the displayed month to the point just below its printed day number.
    ''' It is cleared and refilled on every paint.
    ''' </summary>
    Private ReadOnly _calendarDays As Dictionary(Of Integer, Point)
    ''' <summary>
    ''' On-screen areas of the events drawn in the last paint, used for tooltips and right-click
    ''' lookup. It is cleared and refilled on every paint.
    ''' </summary>
    Private ReadOnly _calendarEvents As List(Of CalendarEvent)
    Private ReadOnly _eventTip As EventToolTip

    Private _Holidays As List(Of R_HolidayDTO)
    Private _Availables As List(Of R_AvailableDTO)
    Private _Notes As List(Of R_NoteDTO)
    Private _Flags As List(Of R_FlagDTO)
    Private _AvailableColors As List(Of R_AvailableColorDTO)

#Region "Constructors"
    ''' <summary>
    ''' Starts on the 1st of the current month, with the active window beginning now for 30 days.
    ''' The tooltip is added as a hidden child control so it can be placed over the grid later.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Me._FirstLoad = False

        BackColor = Color.White

        _events = New List(Of IEvent)
        _Holidays = New List(Of R_HolidayDTO)
        _Availables = New List(Of R_AvailableDTO)
        _Notes = New List(Of R_NoteDTO)
        _Flags = New List(Of R_FlagDTO)
        _AvailableColors = New List(Of R_AvailableColorDTO)

        _calendarDate = New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1)
        _CutOffDate = DateTime.Now
        _ActiveDays = 30
        _dayOfWeekFont = New Font("Arial", 10, FontStyle.Regular)
        _daysFont = New Font("Arial", 10, FontStyle.Regular)
        _CutOffDateFont = New Font("Arial", 10, FontStyle.Bold)
        _dateHeaderFont = New Font("Arial", 12, FontStyle.Bold)

        _calendarDays = New Dictionary(Of Integer, Point)()
        _calendarEvents = New List(Of CalendarEvent)()

        _showArrowControls = True
        _showDateInHeader = True

        _eventTip = New EventToolTip() With {.Visible = False}
        Controls.Add(_eventTip)
    End Sub

    ''' <summary>
    ''' Repaints on parent resize as well, because the cell sizes come from ClientSize, which may
    ''' change along with the parent.
    ''' </summary>
    Private Sub CalendarLoad(sender As Object, e As EventArgs) Handles Me.Load
        If Parent IsNot Nothing Then
            AddHandler Parent.Resize, AddressOf ParentResize
        End If
    End Sub
#End Region

#Region "Resize"
    Private Sub ParentResize(sender As Object, e As EventArgs)
        Me.Refresh()
    End Sub
#End Region

#Region "Public Values"
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Runs the first load once at run time: it fetches the colors, then the current month's data,
    ''' then paints. _FirstLoad is set last, so property setters called during this sequence do not
    ''' paint twice.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        If Not Me.DesignMode AndAlso Me._FirstLoad = False Then
            RaiseEvent R_LoadAvailableColors(_AvailableColors)
            _OnLoadData(_calendarDate.ToString("yyyyMM"))
            Me.Refresh()
            _FirstLoad = True
        End If
    End Sub

    ''' <summary>
    ''' Like the other properties below, the setter repaints only at run time and after the first
    ''' load. None of them raises R_LoadData.
    ''' </summary>
    <Category("Sollania_Data")>
     Public Property R_ActiveDays As Integer
        Get
            Return _ActiveDays
        End Get
        Set(value As Integer)
            _ActiveDays = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    <Category("Sollania_Data")>
     Public Property R_CutOffDate As DateTime
        Get
            Return _CutOffDate
        End Get
        Set(value As DateTime)
            _CutOffDate = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this repaints without raising R_LoadData. _events still holds the previous month's
    ''' items, and drawing filters them by this month, so R_Refresh is what fetches the new month's
    ''' data.
    ''' </summary>
    <Category("Sollania_Data")>
     Public Property R_CalendarDate As DateTime
        Get
            Return _calendarDate
        End Get
        Set(value As DateTime)
            _calendarDate = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    <Category("Sollania_Appearance")>
     Public Property R_DateHeaderFont As Font
        Get
            Return _dateHeaderFont
        End Get
        Set(value As Font)
            _dateHeaderFont = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    <Category("Sollania_Appearance")>
     Public Property R_CutOffDateFont As Font
        Get
            Return _CutOffDateFont
        End Get
        Set(value As Font)
            _CutOffDateFont = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    <Category("Sollania_Appearance")>
     Public Property R_DaysFont As Font
        Get
            Return _daysFont
        End Get
        Set(value As Font)
            _daysFont = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    <Category("Sollania_Appearance")>
     Public Property R_DayOfWeekFont As Font
        Get
            Return _dayOfWeekFont
        End Get
        Set(value As Font)
            _dayOfWeekFont = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    <Category("Sollania_Flag")>
     Public Property R_ShowDateInHeader As Boolean
        Get
            Return _showDateInHeader
        End Get
        Set(value As Boolean)
            _showDateInHeader = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The arrow buttons are shown or hidden at once, even in design mode. The repaint, however,
    ''' waits for the first load.
    ''' </summary>
    <Category("Sollania_Flag")>
     Public Property R_ShowArrowControls As Boolean
        Get
            Return _showArrowControls
        End Get
        Set(value As Boolean)
            _showArrowControls = value
            _btnLeft.Visible = value
            _btnRight.Visible = value

            If Not Me.DesignMode AndAlso Me._FirstLoad Then
                Refresh()
            End If
        End Set
    End Property
#End Region

#Region "Data Access"
    ''' <summary>
    ''' Builds _events for pcPeriod ("yyyyMM"). It empties the holiday, availability and note lists,
    ''' lets R_LoadData handlers fill them, then wraps each availability as a status event and each
    ''' note as a note event.
    ''' </summary>
    Private Sub _OnLoadData(pcPeriod As String)
        If _Holidays Is Nothing Then
            _Holidays = New List(Of R_HolidayDTO)
        Else
            _Holidays.Clear()
        End If

        If _Availables Is Nothing Then
            _Availables = New List(Of R_AvailableDTO)
        Else
            _Availables.Clear()
        End If

        If _Notes Is Nothing Then
            _Notes = New List(Of R_NoteDTO)
        Else
            _Notes.Clear()
        End If

        ' In the designer no handlers run, so _events is rebuilt from the emptied lists.
        If Not Me.DesignMode Then
            RaiseEvent R_LoadData(pcPeriod, _Holidays, _Availables, _Notes, _Flags)
        End If

        _events.Clear()

        ' The year and month substrings are converted implicitly to the Integer parameters. For
        ' "202405" they become 2024 and 5, and each record's day number completes the date.
        _events.AddRange(_Availables.Select(Function(x) Me._CreateStatusEvent(pcPeriod.Substring(0, 4), pcPeriod.Substring(4, 2), x.AvailableDate, x)))
        _events.AddRange(_Notes.Select(Function(x) Me._CreateNotesEvent(pcPeriod.Substring(0, 4), pcPeriod.Substring(4, 2), x.NoteDate, x)))
    End Sub
#End Region

#Region "Calendar Events"
    ''' <summary>
    ''' Skipping the paint while _showingToolTip is set keeps moving the tooltip from redrawing the
    ''' whole calendar.
    ''' </summary>
    Private Sub CalendarPaint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If _showingToolTip = True Then
            Return
        End If
        Me.RenderMonthCalendar(e)
    End Sub

    ''' <summary>
    ''' Holidays take priority: when the pointer is over a day's number strip and that day is a
    ''' holiday, the holiday name is shown. Otherwise the first event area under the pointer with
    ''' tooltips enabled is used. If nothing matches, the tooltip is hidden.
    ''' </summary>
    Private Sub CalendarMouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Dim lnEventPosX As Integer
        Dim lnEventPosY As Integer
        ' The hit rectangle covers only the band holding the day number, from the stored point up
        ' by _LastDateHeight. Holidays therefore show a tooltip only there.
        Dim loFoundDays = (From day In _calendarDays Where New Rectangle(day.Value.X, day.Value.Y - _LastDateHeight, _LastCellWidth, _LastDateHeight).Contains(e.X, e.Y))

        If loFoundDays.Count > 0 Then
            ' HolidayDate is matched against the day number, not a full date.
            Dim loFoundHolidays = (From li In _Holidays Where li.HolidayDate = loFoundDays.FirstOrDefault.Key)
            If loFoundHolidays.Count > 0 Then
                ' ShouldRender is turned off while the text and location change, and back on once
                ' the tooltip is placed.
                _eventTip.ShouldRender = False

                _showingToolTip = True
                _eventTip.EventToolTipText = loFoundHolidays.FirstOrDefault.HolidayName.Trim
                Dim loSize As Size = _eventTip.CalculateSize()

                ' The tooltip is placed 5 pixels up and left of the pointer. On either axis where
                ' that would go negative, it falls back to the pointer coordinate, so it opens
                ' down or right instead.
                lnEventPosX = e.X - 5 - loSize.Width
                lnEventPosY = e.Y - 5 - loSize.Height

                If lnEventPosX < 0 Then
                    lnEventPosX = e.X
                End If

                If lnEventPosY < 0 Then
                    lnEventPosY = e.Y
                End If

                _eventTip.Location = New Point(lnEventPosX, lnEventPosY)

                _eventTip.ShouldRender = True
                _eventTip.Visible = True
                _showingToolTip = False

                Return
            End If
        End If

        Dim n As Integer = _calendarEvents.Count
        Dim len As Integer = n - 1
        For i As Integer = 0 To len
            Dim calendarEvent As CalendarEvent = _calendarEvents(i)
            If calendarEvent.EventArea.Contains(e.X, e.Y) AndAlso calendarEvent.Event.TooltipEnabled Then
                _eventTip.ShouldRender = False

                _showingToolTip = True
                _eventTip.EventToolTipText = calendarEvent.Event.EventText

                Dim loSize As Size = _eventTip.CalculateSize()

                lnEventPosX = e.X - 5 - loSize.Width
                lnEventPosY = e.Y - 5 - loSize.Height

                If lnEventPosX < 0 Then
                    lnEventPosX = e.X
                End If

                If lnEventPosY < 0 Then
                    lnEventPosY = e.Y
                End If

                _eventTip.Location = New Point(lnEventPosX, lnEventPosY)

                _eventTip.ShouldRender = True
                _eventTip.Visible = True
                _showingToolTip = False

                Return
            End If
        Next
        _eventTip.Visible = False
        _eventTip.ShouldRender = False
    End Sub

    Private Sub CalendarMouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick
        ' Unlike the hover test, this rectangle is a full cell tall, starting at the top of the
        ' day-number band, so a double-click anywhere in the day's cell counts.
        Dim loFoundDays = (From day In _calendarDays Where New Rectangle(day.Value.X, day.Value.Y - _LastDateHeight, _LastCellWidth, _LastCellHeight).Contains(e.X, e.Y))

        If loFoundDays.Count > 0 Then
            Dim lnDateClick As Integer = loFoundDays.FirstOrDefault.Key

            ' The day must lie within the inclusive window from _CutOffDate to _CutOffDate plus
            ' _ActiveDays. With a cutoff of May 10 and 30 active days, May 10 through June 9
            ' qualify.
            If New Date(_calendarDate.Year, _calendarDate.Month, lnDateClick) < _CutOffDate.Date OrElse _
               New Date(_calendarDate.Year, _calendarDate.Month, lnDateClick) > DateAdd(DateInterval.Day, _ActiveDays, _CutOffDate.Date) Then
                Exit Sub
            End If

            ' Flags are keyed by day number. A day-off or full-maintenance day is drawn grey and
            ' cannot be double-clicked.
            Dim loFlagList As R_FlagDTO = _Flags.Where(Function(h) h.FlagDate = lnDateClick).FirstOrDefault
            If loFlagList IsNot Nothing Then
                If loFlagList.IsDayOff OrElse loFlagList.IsFullMaintenance Then
                    Exit Sub
                End If
            End If

            ' The day is padded to two digits, so day 7 of May 2024 gives "20240507".
            RaiseEvent R_DoubleClick(_calendarDate.ToString("yyyyMM") + lnDateClick.ToString("00"))
        End If
    End Sub

    ''' <summary>
    ''' A right-click on an eligible day (same window and flag rules as double-click) picks that
    ''' day's editable event, or makes a blank note for it, then opens the context menu whose note
    ''' item edits it.
    ''' </summary>
    Private Sub CalendarMouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim loFoundDays = (From day In _calendarDays Where New Rectangle(day.Value.X, day.Value.Y - _LastDateHeight, _LastCellWidth, _LastCellHeight).Contains(e.X, e.Y))

            If loFoundDays.Count > 0 Then
                Dim lnDateClick As Integer = loFoundDays.FirstOrDefault.Key

                If New Date(_calendarDate.Year, _calendarDate.Month, lnDateClick) < _CutOffDate.Date OrElse _
                   New Date(_calendarDate.Year, _calendarDate.Month, lnDateClick) > DateAdd(DateInterval.Day, _ActiveDays, _CutOffDate.Date) Then
                    Exit Sub
                End If

                Dim loFlagList As R_FlagDTO = _Flags.Where(Function(h) h.FlagDate = lnDateClick).FirstOrDefault
                If loFlagList IsNot Nothing Then
                    If loFlagList.IsDayOff OrElse loFlagList.IsFullMaintenance Then
                        Exit Sub
                    End If
                End If

                ' Looks in the areas from the last paint for the first event on that date whose
                ' ReadOnlyEvent is False.
                Dim lFoundEvents = From g In _calendarEvents Where g.CalendarDate.Date = New Date(_calendarDate.Year, _calendarDate.Month, lnDateClick) AndAlso g.Event.ReadOnlyEvent = False

                If lFoundEvents.Count > 0 Then
                    _clickedEvent = lFoundEvents.FirstOrDefault
                Else
                    ' No editable event exists yet, so a blank note is built with an area covering
                    ' the cell below the day number. Editing it then creates the day's note.
                    _clickedEvent = New CalendarEvent()
                    _clickedEvent.CalendarDate = New Date(_calendarDate.Year, _calendarDate.Month, lnDateClick)
                    _clickedEvent.EventArea = New Rectangle(loFoundDays.FirstOrDefault.Value.X, _
                                                            loFoundDays.FirstOrDefault.Value.Y, _
                                                            _LastCellWidth, _
                                                            _LastCellHeight)
                    _clickedEvent.Event = New NoteEvent() With {.EventDate = _clickedEvent.CalendarDate, _
                                                                .EventText = "", _
                                                                .ReadOnlyEvent = False}
                End If

                ' The tooltip is hidden so it does not cover the context menu.
                _eventTip.Visible = False
                _eventTip.ShouldRender = False

                _contextMenuStrip1.Show(Me, e.Location)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The month buttons move _calendarDate by one month, reload that month's data through
    ''' R_LoadData, and repaint.
    ''' </summary>
    Private Sub BtnLeftButtonClicked(sender As Object, e As EventArgs) Handles _btnLeft.Click
        _calendarDate = _calendarDate.AddMonths(-1)
        _OnLoadData(_calendarDate.ToString("yyyyMM"))
        Me.Refresh()
    End Sub

    Private Sub BtnRightButtonClicked(sender As Object, e As EventArgs) Handles _btnRight.Click
        _calendarDate = _calendarDate.AddMonths(1)
        _OnLoadData(_calendarDate.ToString("yyyyMM"))
        Me.Refresh()
    End Sub
#End Region

#Region "Add/Update/etc"
    ''' <summary>
    ''' The dialog receives the clicked event. On OK, that event is swapped in _events for the
    ''' dialog's R_NewEvent, the calendar repaints, and the host is told. _clickedEvent is cleared
    ''' whatever the dialog result.
    ''' </summary>
    Private Sub _miNote_Click(sender As Object, e As EventArgs) Handles _miNote.Click
        If _clickedEvent Is Nothing Then
            Return
        End If

        Dim loEventDetail As New R_EventDetail() With {.R_Event = _clickedEvent.Event}

        If loEventDetail.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _events.Remove(_clickedEvent.Event)
            _events.Add(loEventDetail.R_NewEvent)

            Me.Refresh()

            RaiseEvent R_NoteUpdated(loEventDetail.R_NewEvent.EventDate.ToString("yyyyMMdd"), loEventDetail.R_NewEvent.EventText.Trim())
        End If

        _clickedEvent = Nothing
    End Sub

    ''' <summary>
    ''' Does nothing before the first load, so the host cannot trigger loading ahead of EndInit.
    ''' After that it repeats EndInit's color fetch, data load and paint for the displayed month.
    ''' </summary>
    Public Sub R_Refresh()
        If Not Me.DesignMode AndAlso Me._FirstLoad = True Then
            RaiseEvent R_LoadAvailableColors(_AvailableColors)
            _OnLoadData(_calendarDate.ToString("yyyyMM"))
            Me.Refresh()
            _FirstLoad = True
        End If
    End Sub

    ''' <summary>
    ''' Replaces the first non-status event on the note's date with a new note event built from
    ''' poNote. pcPeriod ("yyyyMM") supplies the year and month, and NoteDate the day. RemoveEvent
    ''' and AddEvent each repaint as well.
    ''' </summary>
    Public Sub R_UpdateNote(ByVal pcPeriod As String, ByVal poNote As R_NoteDTO)
        ' The substrings of pcPeriod are converted implicitly to the numeric Date constructor
        ' arguments.
        Dim lFoundEvents = From event1 In _events Where event1.EventDate = New Date(pcPeriod.Substring(0, 4), pcPeriod.Substring(4, 2), poNote.NoteDate) AndAlso event1.IsStatusEvent = False

        If lFoundEvents.Count > 0 Then
            RemoveEvent(lFoundEvents.First())
        End If

        Dim loMyEvent As IEvent = _CreateNotesEvent(pcPeriod.Substring(0, 4), pcPeriod.Substring(4, 2), poNote.NoteDate, poNote)

        AddEvent(loMyEvent)

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Same replacement as R_UpdateNote, but it targets the status event for the day and builds the
    ''' new one from the availability record.
    ''' </summary>
    Public Sub R_UpdateAvailable(ByVal pcPeriod As String, ByVal poAvailable As R_AvailableDTO)
        Dim lFoundEvents = From event1 In _events Where event1.EventDate = New Date(pcPeriod.Substring(0, 4), pcPeriod.Substring(4, 2), poAvailable.AvailableDate) AndAlso event1.IsStatusEvent = True

        If lFoundEvents.Count > 0 Then
            RemoveEvent(lFoundEvents.First())
        End If

        Dim loMyEvent As IEvent = _CreateStatusEvent(pcPeriod.Substring(0, 4), pcPeriod.Substring(4, 2), poAvailable.AvailableDate, poAvailable)

        AddEvent(loMyEvent)

        Me.Refresh()
     End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Draws a 7-pixel circle outlined in black and filled with loColor. It is shifted 7 pixels
    ''' right and down from the given point, so it sits beside the text that starts there.
    ''' </summary>
    Private Sub _Draw_Circle(ByVal loGraphics As Graphics, _
                             ByVal lnX As Single, _
                             ByVal lnY As Single, _
                             ByVal loColor As Color)
        Const lnCircleSize As Integer = 7

        Dim loCircleRecord As New Rectangle(lnX + lnCircleSize, lnY + lnCircleSize, lnCircleSize, lnCircleSize)

        loGraphics.DrawEllipse(Pens.Black, loCircleRecord)

        Using loBrush As New SolidBrush(loColor)
            loGraphics.FillEllipse(loBrush, loCircleRecord)
        End Using
    End Sub

    ''' <summary>
    ''' Paints the whole month off-screen and copies the result to the screen in one step. It clears
    ''' and rebuilds _calendarDays, _calendarEvents and the _Last layout fields as it goes, and the
    ''' mouse handlers rely on those until the next paint.
    ''' </summary>
    Private Sub RenderMonthCalendar(e As PaintEventArgs)
        _calendarDays.Clear()
        _calendarEvents.Clear()

        ' Everything is drawn into this bitmap first and copied once at the end, which avoids
        ' visible partial drawing.
        Dim chartBitmap As New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
        Dim buffer As Graphics = Graphics.FromImage(chartBitmap)
        Dim loGreyBrush As New SolidBrush(Color.FromArgb(234, 234, 234))
        Dim loDimBrush As New SolidBrush(Color.FromArgb(170, 170, 170))
        Try

        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        buffer.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

        ' Each abbreviated weekday name is measured twice over: once for the header height, and
        ' again to center the name in its column.
        Dim sizeSun As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(0), Me._dayOfWeekFont)
        Dim sizeMon As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(1), Me._dayOfWeekFont)
        Dim sizeTue As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(2), Me._dayOfWeekFont)
        Dim sizeWed As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(3), Me._dayOfWeekFont)
        Dim sizeThu As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(4), Me._dayOfWeekFont)
        Dim sizeFri As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(5), Me._dayOfWeekFont)
        Dim sizeSat As SizeF = buffer.MeasureString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(6), Me._dayOfWeekFont)

        ' The title's width is needed to right-align it. The Japanese UI culture appends " 年"
        ' after the year.
        Dim sizeCalendarTitle As SizeF = buffer.MeasureString(Me._calendarDate.ToString("MMMM", Thread.CurrentThread.CurrentUICulture) + " " + Me._calendarDate.ToString("yyyy", Thread.CurrentThread.CurrentUICulture) + IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), " 年", ""), Me._dateHeaderFont)

        ' The tallest weekday name, rounded up, plus 5 pixels of spacing.
        Dim dayOfWeekHeight As Integer = Me.Max(sizeSun.Height, sizeMon.Height, sizeTue.Height, sizeWed.Height, sizeThu.Height, sizeFri.Height, sizeSat.Height) + 5
        ' Space is reserved for the title row when either the title or the arrow buttons are
        ' shown.
        Dim dateHeight As Integer = If(Me._showDateInHeader OrElse Me._showArrowControls, 30, 0)

        ' Dividing with "/" gives a floating result that is rounded when stored as Integer. A
        ' client width of 740 gives (740 - 40) / 7 = 100 pixels per column.
        Dim cellWidth As Integer = (Me.ClientSize.Width - 40) / 7
        ' The space left after the margins and both header rows is shared among the weeks of the
        ' month, which number 4 to 6 rows.
        Dim cellHeight As Integer = (Me.ClientSize.Height - 40 - dayOfWeekHeight - dateHeight) / Me.NumberOfWeeks(_calendarDate.Year, _calendarDate.Month)

        Dim x As Integer = MARGIN_SIZE
        Dim y As Integer = MARGIN_SIZE

        ' The grid starts on Sunday. lnCurDay counts the previous-month cells still to fill before
        ' day 1; a month starting on Wednesday gives 3.
        Dim loFirstDay = New DateTime(Me._calendarDate.Year, Me._calendarDate.Month, 1).DayOfWeek
        Dim lnWeek = CInt(loFirstDay) + 1
        Dim lnCurDay = lnWeek - 1

        y += dayOfWeekHeight + dateHeight

        _LastCellHeight = cellHeight
        _LastCellWidth = cellWidth
        ' Reset so that the first day registered in this paint sets the height of the day-number
        ' band.
        _LastDateHeight = 0

        Dim lnCurDate As Integer = 1
        Dim lnNextMonthDifference As Integer = 1
        Dim lbIsMonthEnd As Boolean = False
        Dim lbBeginHereReached As Boolean = False
        Dim loBoundaryLine As Boolean
        For row As Integer = 0 To Me.NumberOfWeeks(Me._calendarDate.Year, Me._calendarDate.Month) - 1
            Dim col As Integer = 0

            Do
                Dim lnHeaderOfDateHeight As SizeF
                Dim loBrushColor As Brush = Brushes.Black
                Dim loFlagList As R_FlagDTO

                ' This branch runs once leading cells are used up and days of this month remain.
                If lnCurDay = 0 AndAlso Not lnCurDate > DateTime.DaysInMonth(Me._calendarDate.Year, Me._calendarDate.Month) Then

                    If Not Me._calendarDays.ContainsKey(lnCurDate) Then
                        ' The stored point lies just below this day's number text. The hit tests
                        ' subtract _LastDateHeight to get back to the top of the cell.
                        Me._calendarDays.Add(lnCurDate, New Point(x, y + 2 + buffer.MeasureString(lnCurDate.ToString(CultureInfo.InvariantCulture), _daysFont).Height))

                        If _LastDateHeight = 0 Then
                            _LastDateHeight = 2 + buffer.MeasureString(lnCurDate.ToString(CultureInfo.InvariantCulture), _daysFont).Height
                        End If
                    End If
                    
                    loFlagList = _Flags.Where(Function(h) h.FlagDate = lnCurDate).FirstOrDefault
                    ' The cell is grey outside the active window, and also inside it when the day
                    ' is flagged as a day off or full maintenance.
                    If New Date(Me._calendarDate.Year, Me._calendarDate.Month, lnCurDate) < _CutOffDate.Date OrElse _
                       New Date(Me._calendarDate.Year, Me._calendarDate.Month, lnCurDate) > DateAdd(DateInterval.Day, _ActiveDays, _CutOffDate.Date) Then

                        buffer.FillRectangle(loGreyBrush, x, y, cellWidth, cellHeight)
                    Else
                        If loFlagList IsNot Nothing Then
                            If loFlagList.IsDayOff OrElse loFlagList.IsFullMaintenance Then
                                buffer.FillRectangle(loGreyBrush, x, y, cellWidth, cellHeight)
                            End If
                        End If
                    End If

                    loBoundaryLine = False

                    ' A holiday turns the number red and marks it with a red box. Otherwise Sunday
                    ' (column 0) is red and Saturday (column 6) blue. This color is used only for
                    ' days after the 1st, since the 1st is drawn in black.
                    If _Holidays.Where(Function(h) h.HolidayDate = lnCurDate).Count > 0 Then
                        loBrushColor = Brushes.Red
                        loBoundaryLine = True

                    Else
                        Select Case col
                            Case 0
                                loBrushColor = Brushes.Red
                            Case 6
                                loBrushColor = Brushes.Blue
                        End Select
                    End If

                    ' Only day 1 enters here. Its label includes the month name (full name for
                    ' Japanese, abbreviated otherwise), such as "May 1".
                    If Not lbBeginHereReached Then
                        lbBeginHereReached = True
                        ' When day 1 is the cutoff date it uses the bold cutoff font and a red
                        ' box. Otherwise it uses the normal font, with a red box only for a
                        ' holiday.
                        If New Date(Me._calendarDate.Year, Me._calendarDate.Month, lnCurDate) = Me._CutOffDate.Date Then
                            lnHeaderOfDateHeight = buffer.MeasureString(Me._calendarDate.ToString(IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), "MMMM", "MMM"), Thread.CurrentThread.CurrentUICulture) + " " + lnCurDate.ToString(CultureInfo.InvariantCulture), Me._CutOffDateFont)

                            buffer.DrawRectangle(Pens.Red, x + 5, y + 2, lnHeaderOfDateHeight.Width, lnHeaderOfDateHeight.Height)                            
                            buffer.DrawString(Me._calendarDate.ToString(IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), "MMMM", "MMM"), Thread.CurrentThread.CurrentUICulture) + " " + lnCurDate.ToString(CultureInfo.InvariantCulture), Me._CutOffDateFont, Brushes.Black, x + 5, y + 2)
                        Else
                            If loBoundaryLine Then
                                lnHeaderOfDateHeight = buffer.MeasureString(Me._calendarDate.ToString(IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), "MMMM", "MMM"), Thread.CurrentThread.CurrentUICulture) + " " + lnCurDate.ToString(CultureInfo.InvariantCulture), Me._daysFont)

                                buffer.DrawRectangle(Pens.Red, x + 5, y + 2, lnHeaderOfDateHeight.Width, lnHeaderOfDateHeight.Height)
                            End If

                            buffer.DrawString(Me._calendarDate.ToString(IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), "MMMM", "MMM"), Thread.CurrentThread.CurrentUICulture) + " " + lnCurDate.ToString(CultureInfo.InvariantCulture), Me._daysFont, Brushes.Black, x + 5, y + 2)
                        End If

                        ' Flag circles go right after the label: red for a day off, and green a
                        ' further 10 pixels along for full maintenance.
                        If loFlagList IsNot Nothing Then
                            Dim loHeaderSize As SizeF = buffer.MeasureString(Me._calendarDate.ToString(IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), "MMMM", "MMM"), Thread.CurrentThread.CurrentUICulture) + " " + lnCurDate.ToString(CultureInfo.InvariantCulture), Me._daysFont)

                            If loFlagList.IsDayOff Then
                                _Draw_Circle(buffer, x + 5 + loHeaderSize.Width, y + 2, Color.Red)
                            End If

                            If loFlagList.IsFullMaintenance Then
                                _Draw_Circle(buffer, x + 5 + 10 + loHeaderSize.Width, y + 2, Color.Green)
                            End If
                        End If
                    Else
                        ' For other days the cutoff date is again shown bold in a red box, and
                        ' holidays are boxed in red in the normal font.
                        If New Date(Me._calendarDate.Year, Me._calendarDate.Month, lnCurDate) = Me._CutOffDate.Date Then
                            Dim loHeaderSize As SizeF = buffer.MeasureString(lnCurDate.ToString(CultureInfo.InvariantCulture), Me._CutOffDateFont)

                            buffer.DrawString(lnCurDate.ToString(CultureInfo.InvariantCulture), Me._CutOffDateFont, loBrushColor, x + 5, y + 2)

                            buffer.DrawRectangle(Pens.Red, x + 5, y + 2, loHeaderSize.Width, loHeaderSize.Height)
                        Else
                            buffer.DrawString(lnCurDate.ToString(CultureInfo.InvariantCulture), Me._daysFont, loBrushColor, x + 5, y + 2)

                            If loBoundaryLine Then
                                Dim loHeaderSize As SizeF = buffer.MeasureString(lnCurDate.ToString(CultureInfo.InvariantCulture), Me._daysFont)

                                buffer.DrawRectangle(Pens.Red, x + 5, y + 2, loHeaderSize.Width, loHeaderSize.Height)
                            End If
                        End If

                        If loFlagList IsNot Nothing Then
                            Dim loHeaderSize As SizeF = buffer.MeasureString(lnCurDate.ToString(CultureInfo.InvariantCulture), Me._daysFont)

                            If loFlagList.IsDayOff Then
                                _Draw_Circle(buffer, x + 5 + loHeaderSize.Width, y + 2, Color.Red)
                            End If

                            If loFlagList.IsFullMaintenance Then
                                _Draw_Circle(buffer, x + 5 + 10 + loHeaderSize.Width, y + 2, Color.Green)
                            End If
                        End If
                    End If                    

                    ' Advancing here, and in no other place, keeps day numbers in step with cells.
                    ' Each day is placed exactly once.
                    lnCurDate += 1
                ElseIf lnCurDay > 0 Then
                    ' Leading cells count down to the last day of the previous month. With a
                    ' 30-day previous month and 3 leading cells, they show 28, 29 and 30 in grey.
                    Dim lnDayOfBeginMonth As Integer = DateTime.DaysInMonth(Me._calendarDate.AddMonths(-1).Year, Me._calendarDate.AddMonths(-1).Month) - lnCurDay + 1
                    buffer.DrawString(lnDayOfBeginMonth.ToString(CultureInfo.InvariantCulture), Me._daysFont, loDimBrush, x + 5, y + 2)

                    lnCurDay = lnCurDay - 1
                End If

                ' Every cell, whichever month it belongs to, gets a 3-pixel black border.
                Using loCellPen As New Pen(Color.Black, 3)
                    buffer.DrawRectangle(loCellPen, x, y, cellWidth, cellHeight)
                End Using

                ' This is already true in the cell holding the month's last day, since lnCurDate
                ' was just incremented. The first hit therefore only sets lbIsMonthEnd. Trailing
                ' numbering starts one cell later with the next month's name and day 1, then plain
                ' 2, 3 and so on.
                If lnCurDay = 0 AndAlso lnCurDate > DateTime.DaysInMonth(Me._calendarDate.Year, Me._calendarDate.Month) Then

                    If Not lbIsMonthEnd Then
                        lbIsMonthEnd = True
                    Else
                        If lnNextMonthDifference = 1 Then
                            buffer.DrawString(Me._calendarDate.AddMonths(1).ToString(IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), "MMMM", "MMM"), Thread.CurrentThread.CurrentUICulture) + " " + lnNextMonthDifference.ToString(CultureInfo.InvariantCulture), Me._daysFont, loDimBrush, x + 5, y + 2)
                        Else
                            buffer.DrawString(lnNextMonthDifference.ToString(CultureInfo.InvariantCulture), Me._daysFont, loDimBrush, x + 5, y + 2)
                        End If

                        lnNextMonthDifference = lnNextMonthDifference + 1
                    End If
                End If

                'Next Cell
                x += cellWidth

                col += 1
            Loop While col <= 6

            ' After seven columns the row ends: x returns to the left margin and y moves down one
            ' cell height.
            x = MARGIN_SIZE
            y += cellHeight
        Next

        'Draw DayOfWeek Top Header
        y = MARGIN_SIZE + dateHeight

        x = 20 + (cellWidth - sizeSun.Width) / 2
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Sunday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        x = 20 + (cellWidth - sizeMon.Width) / 2 + cellWidth
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Monday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        x = 20 + (cellWidth - sizeTue.Width) / 2 + (cellWidth * 2)
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Tuesday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        x = 20 + (cellWidth - sizeWed.Width) / 2 + (cellWidth * 3)
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Wednesday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        x = 20 + (cellWidth - sizeThu.Width) / 2 + (cellWidth * 4)
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Thursday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        x = 20 + (cellWidth - sizeFri.Width) / 2 + (cellWidth * 5)
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Friday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        x = 20 + (cellWidth - sizeSat.Width) / 2 + (cellWidth * 6)
        buffer.DrawString(Thread.CurrentThread.CurrentUICulture.DateTimeFormat.AbbreviatedDayNames(CInt(DayOfWeek.Saturday)), Me._dayOfWeekFont, Brushes.Black, x, y)

        ' The title is right-aligned against the right margin at y = 20.
        If Me._showDateInHeader Then
            buffer.DrawString(Me._calendarDate.ToString("MMMM", Thread.CurrentThread.CurrentUICulture) + " " + Me._calendarDate.ToString("yyyy", Thread.CurrentThread.CurrentUICulture) + IIf(Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("ja", StringComparison.InvariantCultureIgnoreCase), " 年", ""), Me._dateHeaderFont, Brushes.Black, Me.ClientSize.Width - MARGIN_SIZE - sizeCalendarTitle.Width, 20)
        End If

        ' Sorting with EventComparer decides the order in which events on the same day are drawn,
        ' and so which is drawn on top.
        _events.Sort(New EventComparer())

        Dim nOfDaysInMonth As Integer = DateTime.DaysInMonth(Me._calendarDate.Year, Me._calendarDate.Month)

        For j As Integer = 1 To nOfDaysInMonth

            ' Only events in the displayed year and month are drawn. This is how records dated
            ' outside the month by the create helpers are left out.
            Dim lFoundEvents = From event1 In _events Where event1.EventDate.Year = Me._calendarDate.Year AndAlso event1.EventDate.Month = Me._calendarDate.Month AndAlso event1.EventDate.Day = j

            If lFoundEvents.Count > 0 Then
                ' add events
                For Each calendarEvent As IEvent In lFoundEvents
                    Dim currentDate As New DateTime(Me._calendarDate.Year, Me._calendarDate.Month, j)

                    Dim alpha As Integer = 255
                    Dim c As Color = Color.FromArgb(alpha, calendarEvent.EventColor.R, calendarEvent.EventColor.G, calendarEvent.EventColor.B)

                    If calendarEvent.IsStatusEvent Then
                        ' A status event is drawn as a rounded strip near the bottom of the cell,
                        ' with its text centered. Text wider than the cell starts at the cell's
                        ' left edge instead.
                        Dim Size = buffer.MeasureString(calendarEvent.EventText, calendarEvent.EventFont)
                        Dim PrintHeaderPositionY As Integer = cellHeight - Size.Height - 24
                        Dim EventRec = Me._calendarDays.Item(j)
                        Dim PrintPositionY As Integer = EventRec.Y - 1
                        Dim PrintPositionX As Integer = (cellWidth - Size.Width) / 2 + EventRec.X


                        If Size.Width > cellWidth Then
                            PrintPositionX = EventRec.X
                        End If
                        ' The event's own color is overwritten here. It stays white unless
                        ' thresholds are loaded.
                        calendarEvent.EventColor = Color.White

                        ' The smallest threshold at or above the event's Percentage is chosen;
                        ' above every threshold, the highest one is used. With thresholds 50, 80
                        ' and 100, a Percentage of 65 takes 80's color, and 120 takes 100's.
                        If _AvailableColors.Count > 0 Then
                            Dim lFoundColor = From colorDTO In _AvailableColors Where colorDTO.PercentageOfAccupancy >= DirectCast(calendarEvent, StatusEvent).Percentage

                            If lFoundColor.Count > 0 Then
                                calendarEvent.EventColor = lFoundColor.OrderBy(Function(loColor) loColor.PercentageOfAccupancy).First().PercentageColor
                            Else
                                calendarEvent.EventColor = _AvailableColors.OrderBy(Function(loColor) loColor.PercentageOfAccupancy).Last().PercentageColor
                            End If
                        End If

                        c = Color.FromArgb(alpha, calendarEvent.EventColor.R, calendarEvent.EventColor.G, calendarEvent.EventColor.B)

                        Dim BeginRect = RoundedRectangle.Create(EventRec.X + 4, EventRec.Y + PrintHeaderPositionY, cellWidth - 8, Size.Height, 5, RoundedRectangle.RectangleCorners.All)

                        Using loFillBrush As New SolidBrush(c), loTextBrush As New SolidBrush(calendarEvent.EventTextColor)
                            buffer.FillPath(loFillBrush, BeginRect)
                            buffer.DrawPath(Pens.Transparent, BeginRect)

                            buffer.DrawString(calendarEvent.EventText, calendarEvent.EventFont, loTextBrush, PrintPositionX, PrintPositionY + PrintHeaderPositionY)
                        End Using

                        ' Each drawn event's area is recorded so that the hover and right-click
                        ' handlers can find it until the next paint.
                        Dim statusCalendarEvent As New CalendarEvent()
                        statusCalendarEvent.EventArea = New Rectangle(EventRec.X + 1, EventRec.Y + PrintHeaderPositionY, cellWidth - 1, Size.Height)
                        statusCalendarEvent.Event = calendarEvent
                        statusCalendarEvent.CalendarDate = currentDate

                        _calendarEvents.Add(statusCalendarEvent)
                    Else
                        ' Note events are filled with alpha 153 out of 255, so the cell shows
                        ' through. Their outline is dark grey.
                        c = Color.FromArgb(153, calendarEvent.EventColor.R, calendarEvent.EventColor.G, calendarEvent.EventColor.B)
                        Dim offset As Integer = 0
                        Dim EventRec = Me._calendarDays.Item(j)

                        Dim Size = buffer.MeasureString(calendarEvent.EventText, calendarEvent.EventFont)

                        Dim PrintPositionY As Integer = EventRec.Y - 1
                        Dim PrintPositionX As Integer = (cellWidth - Size.Width) / 2 + EventRec.X

                        If Size.Width > cellWidth Then
                            PrintPositionX = EventRec.X
                        End If

                        ' A note fills the cell from just below the day number down to 45 pixels
                        ' short of the cell's height. Its text is laid out within that rectangle.
                        Dim lnHeight As Integer = cellHeight - 45

                        Dim loRecord As New Rectangle(EventRec.X + 4, EventRec.Y + offset, cellWidth - 8, lnHeight)

                        Dim BeginRect = RoundedRectangle.Create(loRecord, 5, RoundedRectangle.RectangleCorners.All)

                        Using loFillBrush As New SolidBrush(c), loTextBrush As New SolidBrush(calendarEvent.EventTextColor)
                            buffer.FillPath(loFillBrush, BeginRect)
                            buffer.DrawPath(Pens.DarkGray, BeginRect)

                            buffer.DrawString(calendarEvent.EventText, calendarEvent.EventFont, loTextBrush, loRecord)
                        End Using

                        Dim noteCalendarEvent As New CalendarEvent() With {.EventArea = New Rectangle(EventRec.X + 1, EventRec.Y + offset, cellWidth - 1, lnHeight), _
                                                                           .Event = calendarEvent, _
                                                                           .CalendarDate = currentDate}

                        _calendarEvents.Add(noteCalendarEvent)
                    End If
                Next
            End If
        Next

        buffer.Dispose()

        ' The finished bitmap is copied to the screen in one call. The Finally block frees the
        ' brushes, graphics and bitmap even when drawing throws.
        e.Graphics.DrawImage(chartBitmap, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        Finally
            loGreyBrush.Dispose()
            loDimBrush.Dispose()
            buffer.Dispose()
            chartBitmap.Dispose()
        End Try
    End Sub
#End Region

#Region "Hook Up Events"
    ''' <summary>
    ''' Both list helpers repaint at once, so a remove followed by an add, as in R_UpdateNote,
    ''' paints more than once.
    ''' </summary>
    Private Sub AddEvent(ByVal calendarEvent As IEvent)
        _events.Add(calendarEvent)
        Me.Refresh()
    End Sub

    Private Sub RemoveEvent(ByVal calendarEvent As IEvent)
        _events.Remove(calendarEvent)
        Me.Refresh()
    End Sub
#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' Turns an availability record into a status event for the given day. If the date cannot be
    ''' built, as with day 31 in a 30-day month, the event is dated January 1 of the next year, and
    ''' the month filter in RenderMonthCalendar never draws it.
    ''' </summary>
    Private Function _CreateStatusEvent(pnYear As Integer, pnMonth As Integer, pnDay As Integer, ByVal poAvailable As R_AvailableDTO) As StatusEvent
        Try
            Return New StatusEvent() With {.EventDate = New DateTime(pnYear, pnMonth, pnDay), _
                                    .Reserved = poAvailable.Reserved, _
                                    .Available = poAvailable.Available}
        Catch loException As Exception
            Return New StatusEvent() With {.EventDate = New DateTime(pnYear + 1, 1, 1), _
                                    .EventText = ""}
        End Try
    End Function

    ''' <summary>
    ''' Turns a note record into a note event with SeqNo 1. An invalid date is handled the same way
    ''' as in _CreateStatusEvent, giving a hidden event on January 1 of the next year.
    ''' </summary>
    Private Function _CreateNotesEvent(pnYear As Integer, pnMonth As Integer, pnDay As Integer, ByVal poAvailable As R_NoteDTO) As NoteEvent
        Try
            Return New NoteEvent() With {.EventDate = New DateTime(pnYear, pnMonth, pnDay), _
                                        .EventText = poAvailable.NoteText, _
                                        .SeqNo = 1}
        Catch loException As Exception
            Return New NoteEvent() With {.EventDate = New DateTime(pnYear + 1, 1, 1), _
                                        .EventText = ""}
        End Try
    End Function

    ''' <summary>
    ''' Returns the largest value rounded up to a whole pixel count. For heights 15.2 and 16.1 it
    ''' returns 17.
    ''' </summary>
    Private Function Max(ParamArray value As Single()) As Integer
        Return CInt(value.Max(Function(i) Math.Ceiling(i)))
    End Function

    ''' <summary>
    ''' Counts week rows starting from the month's last day, so it always measures the full month.
    ''' </summary>
    Private Function NumberOfWeeks(year As Integer, month As Integer) As Integer
        Return Me.NumberOfWeeks(New DateTime(year, month, DateTime.DaysInMonth(year, month)))
    End Function

    Private Function NumberOfWeeks(ByVal ldLastDate As DateTime) As Integer
        Dim ldFirstDate As New DateTime(ldLastDate.Year, ldLastDate.Month, 1)

        ' Extends to the last day of the final week (the day before the next Sunday, as the grid
        ' starts on Sunday), then counts weeks from the 1st. A 31-day month starting on Saturday
        ' spans 35 days, so 35 \ 7 + 1 = 6 rows.
        While ldLastDate.Date.AddDays(1).DayOfWeek <> DayOfWeek.Sunday
            ldLastDate = ldLastDate.AddDays(1)
        End While

        Return (ldLastDate.Subtract(ldFirstDate).TotalDays \ 7) + 1
    End Function
#End Region

End Class
End Namespace
