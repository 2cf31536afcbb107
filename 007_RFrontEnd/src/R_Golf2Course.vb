' A single tee-time row that holds up to two flight controls, one in a left panel and one in a
' right panel. R_AddFlight clears both panels, builds each non-maintenance flight and its slots
' from the transfer objects through _GetFlight and _GetSlot, and wires its events through
' _AddFlight. Those flight events are re-raised unchanged as this control's own events, so the
' owner subscribes once per row. Caddy and cart flags for each side are cached when flights are
' added and read by the tee-time panel's Paint handler, which draws coloured markers. Removing a
' flight unhooks its events, drops it from the parent reservation's shared selection lists and
' disposes it.
Partial Public Class R_Golf2Course

    ''' <summary>
    ''' Owning reservation control, set by the public constructor or found lazily by
    ''' ParentGolfReserv.
    ''' </summary>
    Private _GR As R_GolfReservation
    ''' <summary>
    ''' Gives the owning reservation, searching the parent chain only when the constructor did not
    ''' supply it.
    ''' </summary>
    Private ReadOnly Property ParentGolfReserv As R_GolfReservation
        Get
            If _GR Is Nothing Then
                ' The search stores its result in _GR, so later reads skip the walk.
                _GetGolfResvParent(Me)
            End If
            Return _GR
        End Get
    End Property

    ''' <summary>
    ''' Climbs Parent links recursively until it reaches a control whose runtime type is exactly
    ''' R_GolfReservation; a subclass does not match. The control must sit somewhere beneath such a
    ''' control.
    ''' </summary>
    Private Sub _GetGolfResvParent(ByVal poControl As System.Windows.Forms.Control)
        If poControl.GetType.Equals(GetType(R_GolfReservation)) Then
            _GR = poControl
        Else
            _GetGolfResvParent(poControl.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Private so every instance goes through the overload that takes the reservation.
    ''' </summary>
    Private Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Row height is fixed at creation from the reservation's display mode: 33 pixels for Simple,
    ''' 74 for any other mode. Both flight panels are given the same height.
    ''' </summary>
    Public Sub New(ByVal poControl As R_GolfReservation)
        Me.New()
        _GR = poControl
        Select Case _GR._GlobalGolfVariable.R_DisplayMode
            Case R_GolfReservation.eDisplayMode.Simple
                Me.Height = 33

                pnlLeftFlight.Height = 33
                pnlRightFlight.Height = 33
            Case Else
                Me.Height = 74

                pnlLeftFlight.Height = 74
                pnlRightFlight.Height = 74
        End Select
    End Sub

    ''' <summary>
    ''' Backing field for R_TeeTime, kept in step with lblTeeTime.
    ''' </summary>
    Private _TeeTime As String
    ''' <summary>
    ''' Copied into each flight built by _GetFlight, so it must be set before R_AddFlight for new
    ''' flights to receive it.
    ''' </summary>
    Friend _IsSwapWarning As Boolean
    Private _IsAdditionalTeeTime As Boolean
    ''' <summary>
    ''' Shared with every flight and slot this row builds; set it before R_AddFlight so they get it.
    ''' </summary>
    Friend _ToolTip As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Values are bit flags, so AllFlight is 3, both sides together. The code here compares them
    ''' with equality, not bit masks.
    ''' </summary>
    Public Enum eWhichFlight
        LeftFlight = 1
        RightFlight = 2
        AllFlight = 1 + 2
    End Enum

    ''' <summary>
    ''' These events relay the matching events of the contained flights to whoever owns this row.
    ''' </summary>
    Friend Event R_SlotInfo(ByVal poSlotInfo As R_GolfSlot.C_SlotInfo)
    Friend Event R_FlightInfo(ByVal poFlightInfo As R_GolfFlight.C_FlightInfo)
    Friend Event R_FlightButton(ByVal poFlightInfo As R_GolfFlight.C_FlightInfo)
    Friend Event R_CaddyAssignment(ByVal poCaddyAssignmentInfo As R_GolfFlight.C_CaddyAssigmentInfo)
    ''' <summary>
    ''' plCancel is ByRef so a handler can veto the drop, and the result flows back through
    ''' _OnDragDropAction to the raising flight.
    ''' </summary>
    Friend Event R_DragDropAction(poDragFromInfo As R_GolfFlight.C_DragFromInfo, _
                                  poDropToInfo As R_GolfFlight.C_DropToInfo, _
                                  ByRef plCancel As Boolean)
    Friend Event R_SwapAction(poSwapFromInfo As R_GolfFlight.C_SwapFromInfo, _
                              poSwapToInfo As R_GolfFlight.C_SwapToInfo, _
                              ByRef plCancel As Boolean)
    Friend Event R_BlockUnBlockAction(plIsBlock As Boolean, poFlights As List(Of R_GolfFlight))

    ''' <summary>
    ''' Left-flight request and assignment state, captured in R_AddFlight and read only by
    ''' pnlTeeTime_Paint.
    ''' </summary>
    Private L_IsCadyRequest As Boolean
    Private L_IsGolfCartRequest As Boolean
    Private L_NumberOfCaddy As Integer
    Private L_NumberOfCart As Integer

    ''' <summary>
    ''' The same state for the right flight.
    ''' </summary>
    Private R_IsCadyRequest As Boolean
    Private R_IsGolfCartRequest As Boolean
    Private R_NumberOfCaddy As Integer
    Private R_NumberOfCart As Integer

    ''' <summary>
    ''' Sums R_SlotCount of the requested side or sides. For example, with AllFlight, a left flight
    ''' with 4 slots and a right flight with 2 give 6, and an empty panel adds 0.
    ''' </summary>
    Public ReadOnly Property R_GetSlotCount(peWhichFlight As eWhichFlight)
        Get
            Dim llRtn As Integer = 0

            ' AllFlight (3) is tested explicitly because it is not equal to LeftFlight (1).
            If peWhichFlight = eWhichFlight.LeftFlight OrElse _
               peWhichFlight = eWhichFlight.AllFlight Then

                If pnlLeftFlight.Controls.Count > 0 Then
                    ' Each panel holds at most one control, a flight at index 0.
                    llRtn += DirectCast(pnlLeftFlight.Controls(0), R_GolfFlight).R_SlotCount
                End If

            End If

            If peWhichFlight = eWhichFlight.RightFlight OrElse _
               peWhichFlight = eWhichFlight.AllFlight Then

                If pnlRightFlight.Controls.Count > 0 Then
                    llRtn += DirectCast(pnlRightFlight.Controls(0), R_GolfFlight).R_SlotCount
                End If

            End If

            Return llRtn
        End Get
    End Property

    ''' <summary>
    ''' Setting the tee time also updates the visible label.
    ''' </summary>
    Public Property R_TeeTime As String
        Get
            Return _TeeTime
        End Get
        Set(value As String)
            _TeeTime = value
            lblTeeTime.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the whole row's content from one transfer object. A Nothing argument returns at
    ''' once and leaves the current flights and flags untouched.
    ''' </summary>
    Public Sub R_AddFlight(ByVal poFlight2Course As R_GolfDTO2Course)
        If poFlight2Course Is Nothing Then
            Exit Sub
        End If

        ' Tee time and the additional flag are applied even when no flights are built below.
        R_TeeTime = poFlight2Course.TeeTime
        _IsAdditionalTeeTime = poFlight2Course.IsAdditionalTeeTime

        ' Old flights are removed and all indicator state reset first, so a side that gets no new
        ' flight shows no stale markers.
        R_RemoveFlight(eWhichFlight.AllFlight)
        L_IsCadyRequest = False
        L_IsGolfCartRequest = False
        L_NumberOfCaddy = 0
        L_NumberOfCart = 0
        R_IsCadyRequest = False
        R_IsGolfCartRequest = False
        R_NumberOfCaddy = 0
        R_NumberOfCart = 0

        ' With a zero TimeZone both panels stay empty and only the tee time label remains.
        If poFlight2Course.TimeZone <> 0 Then
            Dim loFlight As R_GolfFlight

            ' A maintenance flight gets no control, leaving the left panel empty and its flags
            ' false and zero.
            If Not poFlight2Course.LeftFlight.IsMaintenance Then
                loFlight = _GetFlight(poFlight2Course, _
                                      poFlight2Course.LeftFlight)
                loFlight.IsCaddyAssignment = poFlight2Course._IsCaddyAssignment
                loFlight.IsRightClickOverwrite = poFlight2Course._IsRightClickOverwrite

                loFlight.CaddyId = poFlight2Course.LeftFlight.CaddyId
                loFlight.CaddyName = poFlight2Course.LeftFlight.CaddyName
                loFlight.NumberOfCaddy = poFlight2Course.LeftFlight.NumberOfCaddy
                loFlight.NumberOfCart = poFlight2Course.LeftFlight.NumberOfCart
                loFlight.NumberOfPlayer = poFlight2Course.LeftFlight.NumberOfPlayer
                loFlight.NumberOfPlayerCI = poFlight2Course.LeftFlight.NumberOfPlayerCI
                loFlight.NumberOfPlayerCO = poFlight2Course.LeftFlight.NumberOfPlayerCO
                loFlight.NumberOfRequestCaddy = poFlight2Course.LeftFlight.NumberOfRequestCaddy
                loFlight.NumberOfRequestCart = poFlight2Course.LeftFlight.NumberOfRequestCart
                ' Handlers are attached before the flight enters the panel, matching the unhooking
                ' order in _RemoveFlight.
                _AddFlight(loFlight)
                pnlLeftFlight.Controls.Add(loFlight)
                ' Kept for the paint handler, which decides red or green markers from these
                ' values.
                L_IsCadyRequest = poFlight2Course.LeftFlight.IsCadyRequest
                L_IsGolfCartRequest = poFlight2Course.LeftFlight.IsGolfCartRequest
                L_NumberOfCaddy = poFlight2Course.LeftFlight.NumberOfCaddy
                L_NumberOfCart = poFlight2Course.LeftFlight.NumberOfCart
            End If

            ' Same handling as the left side, applied to the right flight and the right-side
            ' flags.
            If Not poFlight2Course.RightFlight.IsMaintenance Then
                loFlight = _GetFlight(poFlight2Course, _
                                      poFlight2Course.RightFlight)
                loFlight.IsCaddyAssignment = poFlight2Course._IsCaddyAssignment
                loFlight.IsRightClickOverwrite = poFlight2Course._IsRightClickOverwrite

                loFlight.CaddyId = poFlight2Course.RightFlight.CaddyId
                loFlight.CaddyName = poFlight2Course.RightFlight.CaddyName
                loFlight.NumberOfCaddy = poFlight2Course.RightFlight.NumberOfCaddy
                loFlight.NumberOfCart = poFlight2Course.RightFlight.NumberOfCart
                loFlight.NumberOfPlayer = poFlight2Course.RightFlight.NumberOfPlayer
                loFlight.NumberOfPlayerCI = poFlight2Course.RightFlight.NumberOfPlayerCI
                loFlight.NumberOfPlayerCO = poFlight2Course.RightFlight.NumberOfPlayerCO
                loFlight.NumberOfRequestCaddy = poFlight2Course.RightFlight.NumberOfRequestCaddy
                loFlight.NumberOfRequestCart = poFlight2Course.RightFlight.NumberOfRequestCart
                _AddFlight(loFlight)
                pnlRightFlight.Controls.Add(loFlight)
                R_IsCadyRequest = poFlight2Course.RightFlight.IsCadyRequest
                R_IsGolfCartRequest = poFlight2Course.RightFlight.IsGolfCartRequest
                R_NumberOfCaddy = poFlight2Course.RightFlight.NumberOfCaddy
                R_NumberOfCart = poFlight2Course.RightFlight.NumberOfCart
            End If
        End If

        ' Forces a repaint so the indicators reflect the new flags.
        pnlTeeTime.Invalidate()
    End Sub

    ''' <summary>
    ''' Removes the flight on the chosen side or both; a side with an empty panel is skipped by
    ''' _RemoveFlight.
    ''' </summary>
    Public Sub R_RemoveFlight(ByVal peWhichFlight As eWhichFlight)
        Select Case peWhichFlight
            Case eWhichFlight.LeftFlight
                _RemoveFlight(pnlLeftFlight)
            Case eWhichFlight.RightFlight
                _RemoveFlight(pnlRightFlight)
            Case eWhichFlight.AllFlight
                _RemoveFlight(pnlLeftFlight)
                _RemoveFlight(pnlRightFlight)
        End Select

        ' Repaints the tee-time panel. The indicator flags themselves are left as they were.
        pnlTeeTime.Invalidate()
    End Sub

    ''' <summary>
    ''' Passes the clear-selection request to whichever flights are present.
    ''' </summary>
    Public Sub R_UnSelectAll()
        If pnlLeftFlight.Controls.Count > 0 Then
            DirectCast(pnlLeftFlight.Controls(0), R_GolfFlight).R_UnSelectAll()
        End If

        If pnlRightFlight.Controls.Count > 0 Then
            DirectCast(pnlRightFlight.Controls(0), R_GolfFlight).R_UnSelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Every handler attached here has a matching RemoveHandler in _RemoveFlight; adding one here
    ''' without the other would keep a disposed flight hooked to this row.
    ''' </summary>
    Private Sub _AddFlight(ByVal poFlight As R_GolfFlight)
        AddHandler poFlight.R_FlightInfo, AddressOf _OnFlightInfo
        AddHandler poFlight.R_FlightButton, AddressOf _OnFlightButton
        AddHandler poFlight.R_CaddyAssignment, AddressOf _OnCaddyAssignment
        AddHandler poFlight.R_DragDropAction, AddressOf _OnDragDropAction
        AddHandler poFlight.R_SwapAction, AddressOf _OnSwapAction
        AddHandler poFlight.R_SlotInfo, AddressOf _OnSlotInfo
        AddHandler poFlight.R_BlockUnBlockAction, AddressOf _OnBlockUnBlockAction
    End Sub

    ''' <summary>
    ''' Tears down the single flight in the panel. An empty panel is a no-op.
    ''' </summary>
    Private Sub _RemoveFlight(ByVal poPanel As Panel)
        Dim loFlight As R_GolfFlight

        If poPanel.Controls.Count > 0 Then
            loFlight = poPanel.Controls(0)

            'dispose the flight
            loFlight.R_RemoveSlot(1, 2, 3, 4)

            RemoveHandler loFlight.R_FlightInfo, AddressOf _OnFlightInfo
            RemoveHandler loFlight.R_FlightButton, AddressOf _OnFlightButton
            RemoveHandler loFlight.R_CaddyAssignment, AddressOf _OnCaddyAssignment
            RemoveHandler loFlight.R_DragDropAction, AddressOf _OnDragDropAction
            RemoveHandler loFlight.R_SwapAction, AddressOf _OnSwapAction
            RemoveHandler loFlight.R_SlotInfo, AddressOf _OnSlotInfo
            RemoveHandler loFlight.R_BlockUnBlockAction, AddressOf _OnBlockUnBlockAction

            ' The reservation's shared lists hold flight references. Dropping this one keeps
            ' block, unblock and cell-selection actions from reaching a disposed flight.
            With ParentGolfReserv._GlobalGolfVariable
                .R_BlockSelectedGolfFlights.Remove(loFlight)
                .R_UnBlockSelectedGolfFlights.Remove(loFlight)
                .R_SelectedCellFlights.Remove(loFlight)
            End With

            ' Removed from the panel before Dispose, and Clear then empties anything else left in
            ' the panel.
            poPanel.Controls.Remove(loFlight)
            loFlight.Dispose()
            loFlight = Nothing

            poPanel.Controls.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Each _On handler forwards its flight event unchanged as this row's event of the same name.
    ''' </summary>
    Private Sub _OnSlotInfo(ByVal poSlotInfo As R_GolfSlot.C_SlotInfo)
        RaiseEvent R_SlotInfo(poSlotInfo)
    End Sub

    Private Sub _OnFlightInfo(ByVal poFlightInfo As R_GolfFlight.C_FlightInfo)
        RaiseEvent R_FlightInfo(poFlightInfo)
    End Sub

    Private Sub _OnFlightButton(ByVal poFlightInfo As R_GolfFlight.C_FlightInfo)
        RaiseEvent R_FlightButton(poFlightInfo)
    End Sub

    Private Sub _OnCaddyAssignment(ByVal poCaddyAssignmentInfo As R_GolfFlight.C_CaddyAssigmentInfo)
        RaiseEvent R_CaddyAssignment(poCaddyAssignmentInfo)
    End Sub

    ''' <summary>
    ''' Because plCancel is ByRef through both the handler and RaiseEvent, a cancel set by an outer
    ''' handler reaches the flight that started the drag.
    ''' </summary>
    Private Sub _OnDragDropAction(poDragFromInfo As R_GolfFlight.C_DragFromInfo, _
                                  poDropToInfo As R_GolfFlight.C_DropToInfo, _
                                  ByRef plCancel As Boolean)
        RaiseEvent R_DragDropAction(poDragFromInfo, _
                                    poDropToInfo, _
                                    plCancel)
    End Sub

    ''' <summary>
    ''' Same ByRef cancel path as the drag-drop relay, for swaps.
    ''' </summary>
    Private Sub _OnSwapAction(poSwapFromInfo As R_GolfFlight.C_SwapFromInfo, _
                              poSwapToInfo As R_GolfFlight.C_SwapToInfo, _
                              ByRef plCancel As Boolean)
        RaiseEvent R_SwapAction(poSwapFromInfo, _
                                poSwapToInfo, _
                                plCancel)
    End Sub

    Private Sub _OnBlockUnBlockAction(plIsBlock As Boolean, _
                                      poFlights As List(Of R_GolfFlight))
        RaiseEvent R_BlockUnBlockAction(plIsBlock, poFlights)
    End Sub

    ''' <summary>
    ''' Builds one flight control: course-level values come from poFlight2Course and flight-level
    ''' values from poDTOFlight. Each of up to four present slots is added and given the flight's
    ''' caddy, cart and player figures.
    ''' </summary>
    Private Function _GetFlight(ByVal poFlight2Course As R_GolfDTO2Course, _
                                ByVal poDTOFlight As R_GolfDTOFlight) As R_GolfFlight

        Dim loRtn As New R_GolfFlight(_GR)
        Dim loSlot As R_GolfSlot

        With loRtn
            ._ToolTip = _ToolTip
            ' Tooltip and swap warning are taken from this row's fields at build time.
            ._IsSwapWarning = _IsSwapWarning

            If Not poFlight2Course Is Nothing Then
                .R_CourseDate = poFlight2Course.CourseDate
                .R_TeeTime = poFlight2Course.TeeTime
                .R_TimeZone = poFlight2Course.TimeZone
                .R_IsDayOff = poFlight2Course.IsDayOff
                .R_IsCaptainTime = poFlight2Course.IsCaptainTime
            End If

            If Not poDTOFlight Is Nothing Then
                .R_Course = poDTOFlight.Course
                .R_CourseName = poDTOFlight.CourseName
                .R_IsMaintenance = poDTOFlight.IsMaintenance
                .R_IsBlock = poDTOFlight.IsBlock
                .R_AgentId = poDTOFlight.AgentId

                ' A maintenance flight is built with no slots.
                If Not .R_IsMaintenance Then
                    If Not poDTOFlight.Slot1 Is Nothing Then
                        loSlot = _GetSlot(poDTOFlight.Slot1)
                        ' The slot is added to the flight first, then given the caddy assignment
                        ' mode and the flight-level counts, so all slots of one flight carry the
                        ' same figures.
                        loRtn.R_AddSlot(loSlot)
                        loSlot.IsCaddyAssignment = poFlight2Course._IsCaddyAssignment
                        loSlot.CaddyId = poDTOFlight.CaddyId
                        loSlot.CaddyName = poDTOFlight.CaddyName
                        loSlot.NumberOfCaddy = poDTOFlight.NumberOfCaddy
                        loSlot.NumberOfCart = poDTOFlight.NumberOfCart
                        loSlot.NumberOfPlayer = poDTOFlight.NumberOfPlayer
                        loSlot.NumberOfPlayerCI = poDTOFlight.NumberOfPlayerCI
                        loSlot.NumberOfPlayerCO = poDTOFlight.NumberOfPlayerCO
                        loSlot.NumberOfRequestCaddy = poDTOFlight.NumberOfRequestCaddy
                        loSlot.NumberOfRequestCart = poDTOFlight.NumberOfRequestCart
                    End If

                    If Not poDTOFlight.Slot2 Is Nothing Then
                        loSlot = _GetSlot(poDTOFlight.Slot2)
                        loRtn.R_AddSlot(loSlot)
                        loSlot.IsCaddyAssignment = poFlight2Course._IsCaddyAssignment
                        loSlot.CaddyId = poDTOFlight.CaddyId
                        loSlot.CaddyName = poDTOFlight.CaddyName
                        loSlot.NumberOfCaddy = poDTOFlight.NumberOfCaddy
                        loSlot.NumberOfCart = poDTOFlight.NumberOfCart
                        loSlot.NumberOfPlayer = poDTOFlight.NumberOfPlayer
                        loSlot.NumberOfPlayerCI = poDTOFlight.NumberOfPlayerCI
                        loSlot.NumberOfPlayerCO = poDTOFlight.NumberOfPlayerCO
                        loSlot.NumberOfRequestCaddy = poDTOFlight.NumberOfRequestCaddy
                        loSlot.NumberOfRequestCart = poDTOFlight.NumberOfRequestCart
                    End If

                    If Not poDTOFlight.Slot3 Is Nothing Then
                        loSlot = _GetSlot(poDTOFlight.Slot3)
                        loRtn.R_AddSlot(loSlot)
                        loSlot.IsCaddyAssignment = poFlight2Course._IsCaddyAssignment
                        loSlot.CaddyId = poDTOFlight.CaddyId
                        loSlot.CaddyName = poDTOFlight.CaddyName
                        loSlot.NumberOfCaddy = poDTOFlight.NumberOfCaddy
                        loSlot.NumberOfCart = poDTOFlight.NumberOfCart
                        loSlot.NumberOfPlayer = poDTOFlight.NumberOfPlayer
                        loSlot.NumberOfPlayerCI = poDTOFlight.NumberOfPlayerCI
                        loSlot.NumberOfPlayerCO = poDTOFlight.NumberOfPlayerCO
                        loSlot.NumberOfRequestCaddy = poDTOFlight.NumberOfRequestCaddy
                        loSlot.NumberOfRequestCart = poDTOFlight.NumberOfRequestCart
                    End If

                    If Not poDTOFlight.Slot4 Is Nothing Then
                        loSlot = _GetSlot(poDTOFlight.Slot4)
                        loRtn.R_AddSlot(loSlot)
                        loSlot.IsCaddyAssignment = poFlight2Course._IsCaddyAssignment
                        loSlot.CaddyId = poDTOFlight.CaddyId
                        loSlot.CaddyName = poDTOFlight.CaddyName
                        loSlot.NumberOfCaddy = poDTOFlight.NumberOfCaddy
                        loSlot.NumberOfCart = poDTOFlight.NumberOfCart
                        loSlot.NumberOfPlayer = poDTOFlight.NumberOfPlayer
                        loSlot.NumberOfPlayerCI = poDTOFlight.NumberOfPlayerCI
                        loSlot.NumberOfPlayerCO = poDTOFlight.NumberOfPlayerCO
                        loSlot.NumberOfRequestCaddy = poDTOFlight.NumberOfRequestCaddy
                        loSlot.NumberOfRequestCart = poDTOFlight.NumberOfRequestCart
                    End If
                End If
            End If

            ' Fill docking makes the flight take the whole panel it is added to.
            .Dock = DockStyle.Fill
        End With

        Return loRtn
    End Function

    ''' <summary>
    ''' Copies the slot transfer object field by field into a new slot control. The callers only
    ''' call it with a non-Nothing slot.
    ''' </summary>
    Private Function _GetSlot(ByVal poDTOSlot As R_GolfDTOSlot) As R_GolfSlot
        Dim loRtn As New R_GolfSlot(_GR)

        With loRtn
            ._ToolTip = _ToolTip

            .R_HoleSequence = poDTOSlot.HoleSequence
            .R_NumberOfHoles = poDTOSlot.NumberOfHoles
            .R_ReservationName = poDTOSlot.ReservationName
            .R_ReservationNumber = poDTOSlot.ReservationNumber
            .R_ReservationStatus = poDTOSlot.ReservationStatus
            .R_ReservationType = poDTOSlot.ReservationType
            .R_PlayerStatus = poDTOSlot.PlayerStatus
            .R_PlayerSequence = poDTOSlot.PlayerSequence
            .R_AgentId = poDTOSlot.AgentId
            .R_PlayerType = poDTOSlot.PlayerType
            ._PassportNo = poDTOSlot.PassportNo
            .RateCode = poDTOSlot.RateCode

            ._RateName = poDTOSlot.RateName
            ._RateType = poDTOSlot.RateType
            ._DiscountCardNo = poDTOSlot.DiscountCardNo

            ._ReservedBy = poDTOSlot.ReservedBy
            ._EventName = poDTOSlot.EventName
            ._MemberId = poDTOSlot.MemberId

            ._PlayerFirstName = poDTOSlot.PlayerFirstName
            ._PlayerLastName = poDTOSlot.PlayerLastName
            ._Note = poDTOSlot.Note
            .IsCadyRequest = poDTOSlot.IsCadyRequest
        End With

        Return loRtn
    End Function

    ''' <summary>
    ''' Chooses the panel background, then in Normal display mode draws a caddy circle and a cart
    ''' square for each side that has a request or an assignment.
    ''' </summary>
    Private Sub pnlTeeTime_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlTeeTime.Paint

        ' Additional tee times get a silver background; other rows use the fixed blue-grey.
        If _IsAdditionalTeeTime Then
            pnlTeeTime.BackColor = Color.Silver
        Else
            pnlTeeTime.BackColor = Color.FromArgb(211, 215, 238)
        End If

        Dim loLeftCaddyIndicator As System.Drawing.Brush
        Dim loLeftCartIndicator As System.Drawing.Brush
        Dim loRightCaddyIndicator As System.Drawing.Brush
        Dim loRightCartIndicator As System.Drawing.Brush

        ' Markers are drawn at y 34, inside the 74-pixel row; Simple mode rows are 33 pixels and
        ' get none.
        If ParentGolfReserv._GlobalGolfVariable.R_DisplayMode = R_GolfReservation.eDisplayMode.Normal Then
            'Request = red indicator, assigned = green indicator (green takes priority)
            If L_IsCadyRequest OrElse L_NumberOfCaddy > 0 Then
                ' Example: a caddy request with 2 caddies assigned sets red here, then the next
                ' test overwrites it with green.
                If L_IsCadyRequest Then
                    loLeftCaddyIndicator = Brushes.Red
                End If
                If L_NumberOfCaddy > 0 Then
                    loLeftCaddyIndicator = Brushes.Green
                End If

            End If

            If R_IsCadyRequest OrElse R_NumberOfCaddy > 0 Then
                If R_IsCadyRequest Then
                    loRightCaddyIndicator = Brushes.Red
                End If
                If R_NumberOfCaddy > 0 Then
                    loRightCaddyIndicator = Brushes.Green
                End If
            End If

            If L_IsGolfCartRequest OrElse L_NumberOfCart > 0 Then
                If L_IsGolfCartRequest Then
                    loLeftCartIndicator = Brushes.Red
                End If
                If L_NumberOfCart > 0 Then
                    loLeftCartIndicator = Brushes.Green
                End If
            End If

            If R_IsGolfCartRequest OrElse R_NumberOfCart > 0 Then
                If R_IsGolfCartRequest Then
                    loRightCartIndicator = Brushes.Red
                End If
                If R_NumberOfCart > 0 Then
                    loRightCartIndicator = Brushes.Green
                End If

            End If

            ' The draw tests repeat the assignment tests above, so a brush is always chosen before
            ' it is used.
            If L_IsCadyRequest OrElse L_NumberOfCaddy > 0 Then
                ' Left caddy circle at x 4 and left cart square at x 18; the right pair sits at x
                ' 40 and x 54, each 10 by 10 pixels.
                e.Graphics.FillEllipse(loLeftCaddyIndicator, New Rectangle(4, 34, 10, 10))
            End If

            If L_IsGolfCartRequest OrElse L_NumberOfCart > 0 Then
                e.Graphics.FillRectangle(loLeftCartIndicator, New Rectangle(18, 34, 10, 10))
            End If


            If R_IsCadyRequest OrElse R_NumberOfCaddy > 0 Then
                e.Graphics.FillEllipse(loRightCaddyIndicator, New Rectangle(40, 34, 10, 10))
            End If

            If R_IsGolfCartRequest OrElse R_NumberOfCart > 0 Then
                e.Graphics.FillRectangle(loRightCartIndicator, New Rectangle(54, 34, 10, 10))
            End If
        End If

    End Sub

End Class
