Imports R_FrontEnd.R_GolfCalendar
Imports Xunit

''' <summary>
''' The month availability calendar of April 2030, bookable from the 3rd for 20 days, as a golf screen fills it:
''' a holiday on the 10th, availability on the 5th (1 of 8 taken) and 6th (9 of 10), a note on the 7th, a day off
''' on the 12th; occupancy colours up to 50% green, up to 100% magenta.
''' </summary>
Public Class CalendarStatusTests

    Private ReadOnly _oGreen As Color = Color.FromArgb(0, 160, 0)
    Private ReadOnly _oMagenta As Color = Color.FromArgb(200, 0, 200)
    Private _oCalendar As R_CalendarStatus
    Private ReadOnly _oEvents As New List(Of String)

    Private Sub _Load()
        ' The calendar shows April 2030 because of R_CalendarDate. Bookable days start at the
        ' cutoff, the 3rd, and run for 20 active days, so the 2nd is before the window and the
        ' 24th is past it. The double clicks below rely on both edges.
        _oCalendar = New R_CalendarStatus() With {.R_CalendarDate = #4/1/2030#, .R_CutOffDate = #4/3/2030#, .R_ActiveDays = 20}
        AddHandler _oCalendar.R_LoadAvailableColors, Sub(poColors)
                                                         ' Bands are chosen by occupancy. The 5th is 1 of 8
                                                         ' taken, 12.5%, so it falls in the 50% green band.
                                                         ' The 6th is 9 of 10 taken, 90%, which is past 50
                                                         ' and within 100, so it is magenta.
                                                         poColors.Add(New R_AvailableColorDTO With {.PercentageOfAccupancy = 50, .PercentageColor = _oGreen})
                                                         poColors.Add(New R_AvailableColorDTO With {.PercentageOfAccupancy = 100, .PercentageColor = _oMagenta})
                                                     End Sub
        ' The loaded days are plain day numbers within the shown month, not dates.
        AddHandler _oCalendar.R_LoadData, Sub(pcPeriod, poHolidays, poAvailable, poNotes, poFlags)
                                              poHolidays.Add(New R_HolidayDTO With {.HolidayDate = 10, .HolidayName = "Founders Day"})
                                              poAvailable.Add(New R_AvailableDTO With {.AvailableDate = 5, .Reserved = 1, .Available = 8})
                                              poAvailable.Add(New R_AvailableDTO With {.AvailableDate = 6, .Reserved = 9, .Available = 10})
                                              poNotes.Add(New R_NoteDTO With {.NoteDate = 7, .NoteText = "Tournament"})
                                              poFlags.Add(New R_FlagDTO With {.FlagDate = 12, .IsDayOff = True})
                                          End Sub
        AddHandler _oCalendar.R_DoubleClick, Sub(pcDate) _oEvents.Add("Open " & pcDate)
        AddHandler _oCalendar.R_NoteUpdated, Sub(pcDate, pcNote) _oEvents.Add("Note " & pcDate & " " & pcNote)
        ' Every handler is attached before EndInit, so all of them are in place when
        ' initialisation ends and the month is loaded.
        _oCalendar.BeginInit()
        Ui.Host(_oCalendar, 740, 600)
        _oCalendar.EndInit()
        Ui.Pump()
    End Sub

    ''' <summary>A day's cell (Sunday first) as the calendar lays out the month, in its client coordinates.</summary>
    Private Function _Cell(pnDay As Integer) As Rectangle
        ' April 1, 2030 is a Monday (DayOfWeek 1), so day N sits at index N. For example, the 10th
        ' is index 10: column 3 (Wednesday), row 1.
        Dim lnIndex As Integer = CInt(New Date(2030, 4, 1).DayOfWeek) + pnDay - 1
        Dim lnTop As Integer
        Using loGraphics = _oCalendar.CreateGraphics()
            ' The first row's top is a 20-pixel margin, a 30-pixel band, the measured height of
            ' "Sun" in the weekday font, and 5 more pixels.
            lnTop = 20 + 30 + CInt(Math.Ceiling(loGraphics.MeasureString("Sun", _oCalendar.R_DayOfWeekFont).Height)) + 5
        End Using
        ' The space left below the header, less the bottom margin of 20, is split into five equal
        ' rows. The June case further down clicks into a sixth row, which this helper does not
        ' model.
        Dim lnHeight As Integer = CInt((_oCalendar.ClientSize.Height - 20 - lnTop) / 5)
        ' Columns are 100 pixels wide and start at x 20. So index 10 gives x 320 and row 1.
        Return New Rectangle(20 + (lnIndex Mod 7) * 100, lnTop + (lnIndex \ 7) * lnHeight, 100, lnHeight)
    End Function

    Private Sub _Mouse(pcEvent As String, peButton As MouseButtons, poPoint As Point)
        ' A double click passes a click count of 2, and every other event passes 1.
        Ui.Mouse(_oCalendar, pcEvent, peButton, poPoint.X, poPoint.Y, If(pcEvent = "MouseDoubleClick", 2, 1))
    End Sub

    Private Function _Shows(poImage As Bitmap, pnDay As Integer, poColor As Color) As Boolean
        Dim loCell = _Cell(pnDay)
        ' Every pixel in the day's cell is scanned. The test passes if any pixel matches the
        ' colour's exact ARGB value, so anti-aliased shades do not count.
        Return Enumerable.Range(loCell.Left, loCell.Width).Any(Function(x) Enumerable.Range(loCell.Top, loCell.Height).Any(Function(y) poImage.GetPixel(x, y).ToArgb() = poColor.ToArgb()))
    End Function

    Private Shared Function _Centre(poCell As Rectangle) As Point
        Return New Point(poCell.X + poCell.Width \ 2, poCell.Y + poCell.Height \ 2)
    End Function

    <Fact>
    Public Sub Month_ShowsAvailabilityAndHoliday_NoteEditedInEventDetail_OnlyBookableDaysOpen()
        Ui.Run(Sub()
                   _Load()
                   Using loImage As New Bitmap(_oCalendar.Width, _oCalendar.Height)
                       _oCalendar.DrawToBitmap(loImage, New Rectangle(Point.Empty, loImage.Size))
                       ' The 5th must be green and not magenta. The 6th must be magenta and not
                       ' green.
                       Assert.Equal({True, False, False, True}, {_Shows(loImage, 5, _oGreen), _Shows(loImage, 5, _oMagenta), _Shows(loImage, 6, _oGreen), _Shows(loImage, 6, _oMagenta)})
                   End Using

                   ' The pointer is 50 pixels into the 10th's cell, which is its horizontal
                   ' middle, and 8 pixels below its top.
                   _Mouse("MouseMove", MouseButtons.None, _Cell(10).Location + New Size(50, 8))
                   ' The tip is the one visible child that is not a button. It is held as Object
                   ' so that EventToolTipText is read late-bound.
                   Dim loTip As Object = _oCalendar.Controls.Cast(Of Control)().Single(Function(c) c.Visible AndAlso Not TypeOf c Is Button)
                   Assert.Equal("Founders Day", loTip.EventToolTipText)

                   ' The answer for the event detail dialog is registered before the right click
                   ' that opens it. The "Edit Tournament" event proves the dialog showed the
                   ' stored note.
                   Ui.WhenOpen(Of R_EventDetail)(Sub(poDialog)
                                                    Dim loText = Ui.Find(Of TextBox)(poDialog, "txtEventName")
                                                    _oEvents.Add("Edit " & loText.Text)
                                                    ' A trailing space is typed on purpose. The expected
                                                    ' "Note" event has no trailing space, so the note
                                                    ' arrives trimmed.
                                                    loText.Text = "Tournament 8am "
                                                    Ui.Find(Of Button)(poDialog, "btnOk").PerformClick()
                                                End Sub)
                   _Mouse("MouseClick", MouseButtons.Right, _Centre(_Cell(7)))
                   ' This chooses the first item of the calendar's context menu for the 7th.
                   ToolStripManager.FindToolStrip("_contextMenuStrip1").Items(0).PerformClick()
                   ' A day opens on double click only inside the bookable window and when it is not a day off.
                   For Each lnDay In {2, 8, 12, 24}
                       _Mouse("MouseDoubleClick", MouseButtons.Left, _Centre(_Cell(lnDay)))
                   Next

                   ' Dates in events are written as yyyyMMdd.
                   Assert.Equal({"Edit Tournament", "Note 20300407 Tournament 8am", "Open 20300408"}, _oEvents)

                   ' June 2030 starts on a Saturday and has 30 days: six rows, also where weeks start on Monday.
                   Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                   Try
                       ' June 1, 2030 is a Saturday (index 6), so June 30 is index 35: row 5,
                       ' column 0. The cutoff of the 1st plus 29 active days keeps the 30th
                       ' bookable.
                       _oCalendar.R_CalendarDate = #6/1/2030#
                       _oCalendar.R_CutOffDate = #6/1/2030#
                       _oCalendar.R_ActiveDays = 29
                       ' The point at x 70 lies in the first column (20 to 120). It is 30 pixels
                       ' above the bottom, so it falls in the last row, where June 30 is.
                       _Mouse("MouseDoubleClick", MouseButtons.Left, New Point(70, _oCalendar.ClientSize.Height - 30))
                   Finally
                       ' The Finally block puts en-US back even when the click throws, so later
                       ' code does not run under en-GB.
                       Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                   End Try
                   Assert.Equal("Open 20300630", _oEvents.Last())
                   ' Disposing the hosting form removes the calendar between tests.
                   _oCalendar.FindForm().Dispose()
               End Sub)
    End Sub
End Class
