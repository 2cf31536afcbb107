Imports R_FrontEnd
Imports R_FrontEnd.R_GolfReservation
Imports R_FrontEnd.R_GolfSlot
Imports Xunit

''' <summary>
''' The tee sheet as a reservation screen uses it. Tee 07:00 has 3 players of R1 on course 1, tee 07:10 has
''' 2 players of R2 on course 1; course 2 is empty at both.
''' </summary>
Public Class GolfReservationTests

    ''' <summary>
    ''' The board is rebuilt by _Load in each test, so nothing carries over between them.
    ''' </summary>
    Private _oBoard As R_GolfReservation
    ''' <summary>
    ''' The event handlers append readable lines here, and each test checks the whole sequence.
    ''' </summary>
    Private ReadOnly _oEvents As New List(Of String)

    Private Sub _Load()
        _oBoard = New R_GolfReservation()
        ' Hole counts are written as the enum's integer value. The expected "/9" and "/18" show
        ' that these values equal the number of holes.
        AddHandler _oBoard.R_ReservationMenuClick, Sub(peMenu, poCells) _oEvents.Add(peMenu.ToString() & " " & String.Join(",", poCells.Select(Function(c) c.TeeTime & "/" & c.Course & "/" & CInt(c.NumberOfHoles))))
        AddHandler _oBoard.R_SlotMenuClick, Sub(peMenu, poSlot) _oEvents.Add(peMenu.ToString() & " " & poSlot.TeeTime & "/" & poSlot.Course & " " & poSlot.ReservationName)
        ' The handlers never set plCancel.
        AddHandler _oBoard.R_SwapAction, Sub(poFrom As R_SwapFromInfo, poTo As R_SwapToInfo, ByRef plCancel As Boolean) _oEvents.Add("Swap " & _Names(poFrom.FromSlots.Select(Function(s) s.ReservationName)) & " > " & poTo.ToFlight.TeeTime & "/" & poTo.ToFlight.Course & " " & _Names(poTo.ToSlots.Select(Function(s) s.ReservationName)))
        AddHandler _oBoard.R_DragDropAction, Sub(poFrom As R_DragFromInfo, poTo As R_DropToInfo, ByRef plCancel As Boolean) _oEvents.Add("Move " & _Names(poFrom.FromSlots.Select(Function(s) s.ReservationName)) & " > " & poTo.ToFlight.TeeTime & "/" & poTo.ToFlight.Course)
        Ui.Host(_oBoard, 900, 500)
        ' Flights are added after hosting. Course 2 is left empty at both tee times.
        _oBoard.R_AddFlights({_Tee("07:00", "R1", 3), _Tee("07:10", "R2", 2)}.ToList())
        Ui.Pump()
    End Sub

    Private Shared Function _Names(poNames As IEnumerable(Of String)) As String
        Return "[" & String.Join(",", poNames) & "]"
    End Function

    Private Shared Function _Tee(pcTeeTime As String, pcReservation As String, pnPlayers As Integer) As R_GolfDTO2Course
        Dim loLeft As New R_GolfDTOFlight With {.Course = 1, .CourseName = "East", .NumberOfPlayer = pnPlayers}
        For lnI As Integer = 1 To pnPlayers
            ' Slot fields are set by name through reflection, so pnPlayers must not exceed the
            ' highest SlotN field. Otherwise GetField returns Nothing and SetValue throws.
            GetType(R_GolfDTOFlight).GetField("Slot" & lnI).SetValue(loLeft, New R_GolfDTOSlot With {
                .ReservationName = pcReservation & "-" & lnI, .ReservationNumber = pcReservation, .PlayerSequence = lnI,
                .ReservationType = eReservationType.Regular, .ReservationStatus = eReservationStatus.Reserve,
                .PlayerStatus = ePlayerStatus.Reserve, .NumberOfHoles = eNumberOfHoles.Holes_18, .RateCode = "WKD"})
        Next
        ' The right flight is given only its course number and name, so it starts with no players.
        Return New R_GolfDTO2Course With {.CourseDate = "20300405", .TeeTime = pcTeeTime, .TimeZone = R_GolfFlight.eTimeZone.Morning,
                                         .LeftFlight = loLeft, .RightFlight = New R_GolfDTOFlight With {.Course = 2, .CourseName = "West"}}
    End Function

    Private Function _Flight(pcTeeTime As String, pnCourse As Integer) As R_GolfFlight
        ' Single throws if no flight or more than one flight has that tee time and course.
        Return Ui.All(Of R_GolfFlight)(_oBoard).Single(Function(f) f.R_TeeTime = pcTeeTime AndAlso f.R_Course = pnCourse)
    End Function

    ''' <summary>Drags poSource's grip onto poTarget's grip (what DoDragDrop delivers to the target).</summary>
    Private Shared Sub _Drop(poSource As R_GolfFlight, poTarget As R_GolfFlight)
        ' The dropped data wraps the whole source flight. The same arguments, allowing Move with
        ' effect None, are passed to both DragEnter and DragDrop, so the target judges them alike.
        Dim loArgs As New DragEventArgs(New DataObject(poSource), 0, 0, 0, DragDropEffects.Move, DragDropEffects.None)
        Dim loGrip = Ui.Find(Of R_DragDropPanel)(poTarget, "pnlDragDrop")
        Ui.Input(loGrip, "DragEnter", loArgs)
        Ui.Input(loGrip, "DragDrop", loArgs)
    End Sub

    ''' <summary>Right-clicks poControl; returns the menu items shown, after choosing peChoice.</summary>
    Private Function _Menu(poControl As Control, pcEvent As String, peChoice As eMenuId) As String
        Dim loForm = _oBoard.FindForm()
        Dim loMenu As ContextMenu = Nothing
        ' The wait for the menu is registered before the click, so the popup is caught and closed
        ' once it appears. Its items can then still be read.
        Ui.WhenReady(Function() loForm.ContextMenu IsNot Nothing, Sub()
                                                                      loMenu = loForm.ContextMenu
                                                                      Ui.CloseMenu(loMenu)
                                                                  End Sub)
        Ui.Mouse(poControl, pcEvent, MouseButtons.Right, 5, 5)
        ' Only visible items count, because the board hides the entries that the clicked cell does
        ' not allow.
        Dim loShown = loMenu.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Visible).ToList()
        ' First throws if the wanted choice is not among the shown items.
        loShown.First(Function(m) m.Tag.Equals(peChoice)).PerformClick()
        Return String.Join(" ", loShown.Select(Function(m) m.Tag.ToString()))
    End Function

    <Fact>
    Public Sub AddFlights_Menus_Swap_AndChooseSlotTarget()
        Ui.Run(Sub()
                   _Load()
                   ' The sort key is the tee time joined to the course: "07:001", "07:002",
                   ' "07:101", "07:102". That order yields 3, 0, 2, 0.
                   Assert.Equal({3, 0, 2, 0}, Ui.All(Of R_GolfFlight)(_oBoard).OrderBy(Function(f) f.R_TeeTime & f.R_Course).Select(Function(f) f.R_SlotCount))

                   ' Right click on an empty cell, then on a booked player: each opens the board's menu with what it allows.
                   Assert.Equal("NewRegularReservation NewHalfDayMorning NewRegularReservation9 NewHalfDayMorning9 RefreshAll",
                                _Menu(Ui.Find(Of R_SelectedPanel)(_Flight("07:10", 2), "PnlSlot1"), "MouseClick", eMenuId.NewRegularReservation9))
                   ' This choice and the next are made only for the events they record. Each
                   ' reports the clicked empty cell with 9 or 18 holes.
                   _Menu(Ui.Find(Of R_SelectedPanel)(_Flight("07:00", 2), "PnlSlot1"), "MouseClick", eMenuId.NewHalfDayMorning9)
                   _Menu(Ui.Find(Of R_SelectedPanel)(_Flight("07:10", 2), "PnlSlot1"), "MouseClick", eMenuId.NewHalfDayMorning)
                   ' A booked player answers MouseDown on its transparent panel rather than a
                   ' click.
                   Assert.Equal("ShowReservation ShowPlayer MoveFlight MovePlayer RefreshAll",
                                _Menu(Ui.Find(Of Control)(_Flight("07:00", 1).R_GetSlotAt(2), "R_TransparentPanel1"), "MouseDown", eMenuId.ShowPlayer))

                   ' A whole flight dragged onto an empty one is a swap of all its players.
                   _Drop(_Flight("07:10", 1), _Flight("07:00", 2))

                   ' One selected player dropped on a flight with players: the user picks whom to swap back.
                   Dim lcCaption As String = Nothing
                   Ui.WhenOpen(Of R_GolfChooseSlotTarget)(Sub(poDialog)
                                                             lcCaption = Ui.Find(Of Label)(poDialog, "lblChooseCaption").Text
                                                             ' Box 2 stands for R2-2, the second of the two
                                                             ' players offered at 07:10.
                                                             Ui.Find(Of CheckBox)(poDialog, "chkBox2").Checked = True
                                                             Ui.Find(Of Button)(poDialog, "btnOk").PerformClick()
                                                         End Sub)
                   ' Only R1-1 is selected, so it alone is swapped out of 07:00.
                   _Flight("07:00", 1).R_GetSlotAt(1).R_IsSelected = True
                   _Drop(_Flight("07:00", 1), _Flight("07:10", 1))

                   ' The caption's upper bound of 2 is the number of players at the target.
                   Assert.Equal("Choose 0 to 2 players of course 1, tee time 07:10, to swap back.", lcCaption)
                   Assert.Equal({"NewRegularReservation9 07:10/2/9", "NewHalfDayMorning9 07:00/2/9", "NewHalfDayMorning 07:10/2/18", "ShowPlayer 07:00/1 R1-2", "Swap [R2-1,R2-2] > 07:00/2 []", "Swap [R1-1] > 07:10/1 [R2-2]"}, _oEvents)
                   _oBoard.FindForm().Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub ChosenPlayer_IsTheOneSwapped_WhateverItsSequence()
        Ui.Run(Sub()
                   _Load()
                   ' 07:10 course 1: R2-1 checked out, R2-2 and R2-3 with sequences 5 and 7.
                   Dim loTee = _Tee("07:10", "R2", 3)
                   ' R2-1 is marked checked out, and the two remaining players get sequences 5 and
                   ' 7. This makes box numbers differ from sequences.
                   loTee.LeftFlight.NumberOfPlayerCO = 1
                   loTee.LeftFlight.Slot1.PlayerStatus = ePlayerStatus.CheckOut
                   loTee.LeftFlight.Slot2.PlayerSequence = 5
                   loTee.LeftFlight.Slot3.PlayerSequence = 7
                   ' The update replaces the 07:10 data on the board and records no event.
                   _oBoard.R_Update2Course(loTee)
                   Ui.WhenOpen(Of R_GolfChooseSlotTarget)(Sub(poDialog)
                                                             ' Box 1 yields R2-2, whose sequence is 5. The
                                                             ' checked-out R2-1 is not the first choice, so the
                                                             ' boxes follow the players offered, not
                                                             ' PlayerSequence.
                                                             Ui.Find(Of CheckBox)(poDialog, "chkBox1").Checked = True
                                                             Ui.Find(Of Button)(poDialog, "btnOk").PerformClick()
                                                         End Sub)
                   _Flight("07:00", 1).R_GetSlotAt(1).R_IsSelected = True
                   _Drop(_Flight("07:00", 1), _Flight("07:10", 1))

                   Assert.Equal({"Swap [R1-1] > 07:10/1 [R2-2]"}, _oEvents)
                   _oBoard.FindForm().Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub SelectedPlayers_MoveWhenTargetHasNoneToSwap_AndNothingWhenChoiceCancelled()
        Ui.Run(Sub()
                   _Load()
                   _Flight("07:00", 1).R_GetSlotAt(3).R_IsSelected = True
                   ' The target has no players, so the selected R1-3 is moved without a dialog.
                   _Drop(_Flight("07:00", 1), _Flight("07:00", 2))

                   ' Cancelling the chooser for the second drop leaves no event, so only the move
                   ' is recorded.
                   Ui.WhenOpen(Of R_GolfChooseSlotTarget)(Sub(poDialog) Ui.Find(Of Button)(poDialog, "btnCancel").PerformClick())
                   _Drop(_Flight("07:00", 1), _Flight("07:10", 1))

                   Assert.Equal({"Move [R1-3] > 07:00/2"}, _oEvents)
                   _oBoard.FindForm().Dispose()
               End Sub)
    End Sub
End Class
