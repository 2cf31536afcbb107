' Displays one tee-time slot of a golf reservation grid as a user control that shows either a
' reservation view or a caddy-assignment view. Each display property setter stores its value and
' calls _DisplayIt, which rebuilds all labels and the background and text colors from the current
' fields. Selection and the caddy-request marker are drawn separately in OnPaint, after an
' Invalidate. The owning R_GolfReservation comes from the constructor or is found by walking up
' the parent chain, and it supplies the display mode, the status colors and the shared
' flight-selection lists. Mouse handlers toggle selection or raise R_ShowInfo with a C_SlotInfo
' snapshot, and the hover handler builds tab-aligned tooltip text for the owner-draw handlers to
' measure and paint.
Imports R_Common
Imports System.ComponentModel
Imports System.Threading
Partial Public Class R_GolfSlot
    Inherits UserControl

    ''' <summary>
    ''' The values equal the hole count, and _DisplayIt appends exactly "9" or "18" to the
    ''' reservation-number label from them.
    ''' </summary>
    Public Enum eNumberOfHoles
        Holes_9 = 9
        Holes_18 = 18
    End Enum

    ''' <summary>
    ''' Each type becomes one letter (R, M, A, N, F, B) in the reservation-number label. Regular
    ''' also switches coloring to player status, allows Ctrl-click selection and adds the player
    ''' rows to the tooltip.
    ''' </summary>
    Public Enum eReservationType
        Regular = 1
        Morning = 2
        Afternoon = 3
        Night = 4
        FullDay = 5
        FreeBlock = 6
    End Enum

    ''' <summary>
    ''' Has the same values as ePlayerStatus. _DisplayIt uses this one for coloring only when the
    ''' reservation type is not Regular, and None hides the reservation name and number.
    ''' </summary>
    Public Enum eReservationStatus
        None = 0
        Reserve = 1
        CheckIn = 2
        CheckOut = 3
    End Enum

    ''' <summary>
    ''' For Regular reservations this status chooses the slot colors, and in caddy-assignment mode
    ''' it is shown as RV, CI or CO.
    ''' </summary>
    Public Enum ePlayerStatus
        None = 0
        Reserve = 1
        CheckIn = 2
        CheckOut = 3
    End Enum

    Public Enum ePlayerType
        None = 0
        Guest = 1
        Member = 2
        DiscountCard = 3
    End Enum

    ''' <summary>
    ''' Read only by the hover handler, to choose the rate-type text in the tooltip.
    ''' </summary>
    Public Enum eRateType
        Regular = 0
        GroupFixed = 1
        DiscCard = 2
        ByPlayer = 3
    End Enum

    ''' <summary>
    ''' Passed with R_ShowInfo. The right-click handler fills only the hole, reservation, selection
    ''' and player fields, so course, date, tee time and the day-off, maintenance, captain and
    ''' same-reservation fields keep their default values.
    ''' </summary>
    Friend Structure C_SlotInfo
        Public CourseDate As String
        Public Course As Integer
        Public CourseName As String
        Public TeeTime As String
        Public IsDayOff As Boolean
        Public IsMaintenance As Boolean
        Public IsCaptainTime As Boolean
        Public ReservationName As String
        Public ReservationType As eReservationType
        Public ReservationNumber As String
        Public NumberOfHoles As eNumberOfHoles
        Public ReservationStatus As eReservationStatus
        Public IsSelected As Boolean
        Public HoleSequence As Integer
        Public IsSameReservation As Boolean
        Public PlayerSequence As Integer
        Public PlayerStatus As ePlayerStatus
    End Structure

    ''' <summary>
    ''' Owning reservation control. The public constructor sets it; otherwise ParentGolfReserv
    ''' resolves it on first use.
    ''' </summary>
    Private _GR As R_GolfReservation

    ''' <summary>
    ''' Returns the cached owner and walks up the parent chain on first access if the constructor
    ''' did not supply one. Ctrl-click uses it to reach the shared block and unblock flight lists.
    ''' </summary>
    Private ReadOnly Property ParentGolfReserv As R_GolfReservation
        Get
            If _GR Is Nothing Then
                _GetGolfResvParent(Me)
            End If

            Return _GR
        End Get
    End Property

    ''' <summary>
    ''' Recursive parent walk. GetType().Equals needs the exact type, so a control derived from
    ''' R_GolfReservation does not match and the walk goes past it.
    ''' </summary>
    Private Sub _GetGolfResvParent(poControl As Control)
        If poControl.GetType().Equals(GetType(R_GolfReservation)) Then
            _GR = CType(poControl, R_GolfReservation)
        Else
            _GetGolfResvParent(poControl.Parent)
        End If

    End Sub

    ' Event definitions 
    Friend Event R_ShowInfo(poSlotInfo As C_SlotInfo)
    ''' <summary>
    ''' Raised after Ctrl+left-click toggles _IsSelected, with this slot as the sender.
    ''' </summary>
    Friend Event R_MouseSelectedChanged(poSender As Object)

    ''' <summary>
    ''' Tooltip that the hover handler writes into. It is assigned by other code and must be set
    ''' before the mouse rests on the panel.
    ''' </summary>
    Friend _ToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' These Friend fields are written directly and do not refresh the display, so _DisplayIt must
    ''' be called afterwards for label changes. The hover handler calls Trim on all of them except
    ''' _Note, so they need values by then.
    ''' </summary>
    Friend _PassportNo As String
    ''' <summary>
    ''' Starts as an empty string because _DisplayIt trims it whenever the slot is not in
    ''' caddy-assignment mode.
    ''' </summary>
    Private _RateCode As String = ""
    Friend _RateName As String
    Friend _RateType As eRateType
    Friend _MemberId As String
    Friend _PlayerFirstName As String
    Friend _PlayerLastName As String
    Friend _DiscountCardNo As String
    Friend _ReservedBy As String
    Friend _EventName As String
    Friend _Note As String

    ''' <summary>
    ''' The setter refreshes the display so that the new rate code appears in lblPlayerType.
    ''' </summary>
    Friend Property RateCode As String
        Get
            Return _RateCode
        End Get
        Set(value As String)
            _RateCode = value
            _DisplayIt()
        End Set
    End Property

    Private _IsCadyRequest As Boolean
    ''' <summary>
    ''' The setter only repaints. OnPaint draws the red request dot only when IsCaddyAssignment is
    ''' also True.
    ''' </summary>
    Public Property IsCadyRequest As Boolean
        Get
            Return _IsCadyRequest
        End Get
        Set(value As Boolean)
            _IsCadyRequest = value
            Invalidate(False)
        End Set
    End Property

    Private _IsCaddyAssignment As Boolean
    ''' <summary>
    ''' Switches _DisplayIt between the caddy layout (caddy name, passport, holes, player status)
    ''' and the reservation layout (agent id, rate code, reservation number and type letter).
    ''' </summary>
    Public Property IsCaddyAssignment As Boolean
        Get
            Return _IsCaddyAssignment
        End Get
        Set(value As Boolean)
            _IsCaddyAssignment = value
            _DisplayIt()
        End Set
    End Property

    Private _CaddyId As String
    Public Property CaddyId As String
        Get
            Return _CaddyId
        End Get
        Set(value As String)
            _CaddyId = value
            _DisplayIt()
        End Set
    End Property

    Private _CaddyName As String
    Public Property CaddyName As String
        Get
            Return _CaddyName
        End Get
        Set(value As String)
            _CaddyName = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' This setter and the other count setters below store the value and call _DisplayIt, although
    ''' _DisplayIt reads none of the counts.
    ''' </summary>
    Private _NumberOfPlayer As Integer
    Public Property NumberOfPlayer As Integer
        Get
            Return _NumberOfPlayer
        End Get
        Set(value As Integer)
            _NumberOfPlayer = value
            _DisplayIt()
        End Set
    End Property

    Private _NumberOfRequestCaddy As Integer
    Public Property NumberOfRequestCaddy As Integer
        Get
            Return _NumberOfRequestCaddy
        End Get
        Set(value As Integer)
            _NumberOfRequestCaddy = value
            _DisplayIt()
        End Set
    End Property

    Private _NumberOfRequestCart As Integer
    Public Property NumberOfRequestCart As Integer
        Get
            Return _NumberOfRequestCart
        End Get
        Set(value As Integer)
            _NumberOfRequestCart = value
            _DisplayIt()
        End Set
    End Property

    Private _NumberOfPlayerCI As Integer
    Public Property NumberOfPlayerCI As Integer
        Get
            Return _NumberOfPlayerCI
        End Get
        Set(value As Integer)
            _NumberOfPlayerCI = value
            _DisplayIt()
        End Set
    End Property

    Private _NumberOfPlayerCO As Integer
    Public Property NumberOfPlayerCO As Integer
        Get
            Return _NumberOfPlayerCO
        End Get
        Set(value As Integer)
            _NumberOfPlayerCO = value
            _DisplayIt()
        End Set
    End Property

    Private _NumberOfCaddy As Integer
    Public Property NumberOfCaddy As Integer
        Get
            Return _NumberOfCaddy
        End Get
        Set(value As Integer)
            _NumberOfCaddy = value
            _DisplayIt()
        End Set
    End Property

    Private _NumberOfCart As Integer
    Public Property NumberOfCart As Integer
        Get
            Return _NumberOfCart
        End Get
        Set(value As Integer)
            _NumberOfCart = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' The default Reserve is overwritten to None by the public constructor.
    ''' </summary>
    Private _ReservationStatus As eReservationStatus = eReservationStatus.Reserve
    Private _PlayerStatus As ePlayerStatus = ePlayerStatus.None
    Private _PlayerType As ePlayerType = ePlayerType.None

    ''' <summary>
    ''' Per-status background and text colors read by _DisplayIt. The constructor replaces the
    ''' Reserve, CheckIn and CheckOut backgrounds with the owner's colors, while all text colors and
    ''' the None colors keep these defaults.
    ''' </summary>
    Private _ColorNone As Color = Color.White
    Private _FontColorNone As Color = Color.Black
    Private _ColorReserve As Color = Color.FromArgb(235, 241, 222)
    Private _FontColorReserve As Color = Color.Black
    Private _ColorCheckIn As Color = Color.FromArgb(136, 244, 65)
    Private _FontColorCheckIn As Color = Color.Black
    Private _ColorCheckOut As Color = Color.FromArgb(242, 220, 219)
    Private _FontColorCheckOut As Color = Color.Black

    ''' <summary>
    ''' Designer constructor. It is private, so slots can only be created through the overload that
    ''' takes the owner.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the backing fields directly instead of through the properties, so _DisplayIt does not
    ''' run here and the labels keep their designer text until a display property is set.
    ''' </summary>
    Public Sub New(ByVal poControl As R_GolfReservation)
        ' This call is required by the designer.

        Me.New()

        _GR = poControl
        _ReservationStatus = eReservationStatus.None
        _ReservationName = ""
        _ReservationType = eReservationType.Regular
        _ReservationNumber = ""
        _NumberOfHoles = eNumberOfHoles.Holes_9
        _HoleSequence = 0
        _FlightContainer = Nothing
        _PlayerStatus = ePlayerStatus.None
        _PlayerSequence = 0
        ' Add any initialization after the InitializeComponent() call.
        Dim loGolfResvVariable As R_GolfReservation.eDisplayMode = _GR._GlobalGolfVariable.R_DisplayMode
        Select Case loGolfResvVariable
            Case R_GolfReservation.eDisplayMode.Simple
                Panel1.Height = 28
                Me.Height = 28
            Case Else
                Panel1.Height = 70
                Me.Height = 70
        End Select

        ' Only the background colors come from the owner, so status backgrounds match the rest of
        ' the grid.
        Me._ColorCheckIn = _GR.R_ColorCheckIn
        Me._ColorCheckOut = _GR.R_ColorCheckOut
        Me._ColorReserve = _GR.R_ColorReserve

    End Sub

#Region "COLOR and FONT Color Property"

    ''' <summary>
    ''' The color setters in this region only store the value. A new color appears at the next
    ''' _DisplayIt call, which happens when any display property is set, not at once.
    ''' </summary>
    <Category("Sollania_Color_Status")>
    Public Property R_ColorReserve As Color
        Get
            Return _ColorReserve
        End Get
        Set(value As Color)
            _ColorReserve = value
        End Set
    End Property

    <Category("Sollania_Color_Status")>
    Public Property R_FontColorReserve As Color
        Get
            Return _FontColorReserve
        End Get
        Set(value As Color)
            _FontColorReserve = value
        End Set
    End Property

    <Category("Sollania_Color_Status")>
    Public Property R_ColorCheckIn As Color
        Get
            Return _ColorCheckIn
        End Get
        Set(value As Color)
            _ColorCheckIn = value
        End Set
    End Property

    <Category("Sollania_Color_Status")>
    Public Property R_FontColorCheckIn As Color
        Get
            Return _FontColorCheckIn
        End Get
        Set(value As Color)
            _FontColorCheckIn = value
        End Set
    End Property

    <Category("Sollania_Color_Status")>
    Public Property R_ColorCheckOut As Color
        Get
            Return _ColorCheckOut
        End Get
        Set(value As Color)
            _ColorCheckOut = value
        End Set
    End Property

    <Category("Sollania_Color_Status")>
    Public Property R_FontColorCheckOut As Color
        Get
            Return _FontColorCheckOut
        End Get
        Set(value As Color)
            _FontColorCheckOut = value
        End Set
    End Property


#End Region

#Region "Property and Event of Object"

    'Definition of Property

    Private _ReservationName As String
    Private _ReservationType As eReservationType
    Private _ReservationNumber As String
    Private _NumberOfHoles As eNumberOfHoles
    Private _IsSelected As Boolean
    Private _HoleSequence As Integer
    ''' <summary>
    ''' Each setter in this region stores the value and rebuilds the whole display, so setting
    ''' several properties in a row runs _DisplayIt once per property.
    ''' </summary>
    <Category("Sollania")>
    Public Property R_ReservationName As String
        Get
            Return _ReservationName
        End Get
        Set(value As String)
            _ReservationName = value
            _DisplayIt()
        End Set
    End Property
    <Category("Sollania")>
    Public Property R_ReservationNumber As String
        Get
            Return _ReservationNumber
        End Get
        Set(value As String)
            _ReservationNumber = value
            _DisplayIt()
        End Set
    End Property
    <Category("Sollania")>
    Public Property R_ReservationType As eReservationType
        Get
            Return _ReservationType
        End Get
        Set(value As eReservationType)
            _ReservationType = value
            _DisplayIt()
        End Set
    End Property

    <Category("Sollania")>
    Public Property R_NumberOfHoles As eNumberOfHoles
        Get
            Return _NumberOfHoles
        End Get
        Set(value As eNumberOfHoles)
            _NumberOfHoles = value
            _DisplayIt()
        End Set
    End Property

    <Category("Sollania")>
    Public Property R_ReservationStatus As eReservationStatus
        Get
            Return _ReservationStatus
        End Get
        Set(value As eReservationStatus)
            _ReservationStatus = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' The hole sequence is shown only for 18-hole slots whose reservation status is not None and
    ''' whose sequence is above zero.
    ''' </summary>
    <Category("Sollania")>
    Public Property R_HoleSequence As Integer
        Get
            Return _HoleSequence
        End Get
        Set(value As Integer)
            _HoleSequence = value
            _DisplayIt()
        End Set
    End Property

    Private _PlayerSequence As Integer
    <Category("Sollania")>
    Public Property R_PlayerSequence As Integer
        Get
            Return _PlayerSequence
        End Get
        Set(value As Integer)
            _PlayerSequence = value
            _DisplayIt()
        End Set
    End Property

    <Category("Sollania")>
    Public Property R_PlayerStatus As ePlayerStatus
        Get
            Return _PlayerStatus
        End Get
        Set(value As ePlayerStatus)
            _PlayerStatus = value
            _DisplayIt()
        End Set
    End Property

    <Category("Sollania")>
    Public Property R_PlayerType As ePlayerType
        Get
            Return _PlayerType
        End Get
        Set(value As ePlayerType)
            _PlayerType = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' Only repaints. The dotted red frame comes from OnPaint, and the labels and colors stay
    ''' unchanged.
    ''' </summary>
    <Category("Sollania")>
    Public Property R_IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            _IsSelected = value

            Invalidate(False) 'Force to paint
        End Set
    End Property


#End Region


#Region "Container of Object"
    ''' <summary>
    ''' Flight that holds this slot. Setting it refreshes the display, though _DisplayIt does not
    ''' read it.
    ''' </summary>
    Private _FlightContainer As R_GolfFlight
    Private _Index As Integer

    <Category("Sollania_Container")>
    Public Property C_FlightContainer As R_GolfFlight
        Get
            Return _FlightContainer
        End Get
        Set(value As R_GolfFlight)
            _FlightContainer = value
            _DisplayIt()
        End Set
    End Property
    ''' <summary>
    ''' Position index of the slot. Its setter does not redraw.
    ''' </summary>
    <Category("Sollania_Container")>
    Friend Property C_Index As Integer
        Get
            Return _Index
        End Get
        Set(value As Integer)
            _Index = value
        End Set
    End Property

#End Region

#Region "Agent Id"
    Private _AgentId As String
    ''' <summary>
    ''' Shown in lblAgentId in reservation mode when it is not blank.
    ''' </summary>
    Public Property R_AgentId As String
        Get
            Return _AgentId
        End Get
        Set(ByVal value As String)
            _AgentId = value
            _DisplayIt()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Rebuilds every label and the colors from the current fields. Every display property setter
    ''' calls it, and it is Friend so that code writing the Friend fields directly can refresh
    ''' afterwards.
    ''' </summary>
    Friend Sub _DisplayIt()

        'tambahan
        lblAgentId.Text = ""
        ' lblAgentId shows the caddy name in caddy mode and the agent id otherwise, and it stays
        ' empty when that value is Nothing or whitespace.
        If Me._IsCaddyAssignment Then
            If Not String.IsNullOrWhiteSpace(Me._CaddyName) Then
                lblAgentId.Text = Me._CaddyName
            End If
        Else
            If Not String.IsNullOrWhiteSpace(Me._AgentId) Then
                lblAgentId.Text = Me._AgentId
            End If
        End If

        'tambahan
        If Me._IsCaddyAssignment Then
            ' The rate code is hidden in caddy mode and shown trimmed otherwise.
            lblPlayerType.Visible = False
        Else
            lblPlayerType.Visible = True
            lblPlayerType.Text = _RateCode.Trim
        End If

        ' Regular reservations are colored by the individual player status, and every other
        ' reservation type by the reservation status. A status outside the four cases leaves the
        ' previous colors in place.
        If R_ReservationType = eReservationType.Regular Then
            Select Case R_PlayerStatus
                Case ePlayerStatus.None
                    Me.BackColor = Me._ColorNone
                    Me.ForeColor = Me._FontColorNone
                Case ePlayerStatus.Reserve
                    Me.BackColor = Me._ColorReserve
                    Me.ForeColor = Me._FontColorReserve
                Case ePlayerStatus.CheckIn
                    Me.BackColor = Me._ColorCheckIn
                    Me.ForeColor = Me._FontColorCheckIn
                Case ePlayerStatus.CheckOut
                    Me.BackColor = Me._ColorCheckOut
                    Me.ForeColor = Me._FontColorCheckOut
            End Select
        Else
            Select Case R_ReservationStatus
                Case eReservationStatus.None
                    Me.BackColor = Me._ColorNone
                    Me.ForeColor = Me._FontColorNone
                Case eReservationStatus.Reserve
                    Me.BackColor = Me._ColorReserve
                    Me.ForeColor = Me._FontColorReserve
                Case eReservationStatus.CheckIn
                    Me.BackColor = Me._ColorCheckIn
                    Me.ForeColor = Me._FontColorCheckIn
                Case eReservationStatus.CheckOut
                    Me.BackColor = Me._ColorCheckOut
                    Me.ForeColor = Me._FontColorCheckOut
            End Select
        End If


        'First Line
        lblReservationName.Text = ""
        ' The name is hidden when the status is None. The constructor sets _ReservationName to an
        ' empty string so that Trim has a value to work on.
        If R_ReservationStatus <> eReservationStatus.None Then
            lblReservationName.Text = _ReservationName.Trim
        End If

        'Second Lines
        lblPassportNo.Text = ""
        If Not String.IsNullOrWhiteSpace(_PassportNo) Then lblPassportNo.Text = _PassportNo.Trim

        lblReservationNo.Text = ""
        ' Caddy layout example: passport "P1", 18 holes and player status CheckIn give "P1 (18)
        ' CI". With player status None the text stops after ") ".
        If Me._IsCaddyAssignment Then
            If Not String.IsNullOrWhiteSpace(Me._PassportNo) Then lblReservationNo.Text = Me._PassportNo.Trim & " ("

            Select Case R_NumberOfHoles
                Case eNumberOfHoles.Holes_9
                    lblReservationNo.Text &= "9"
                Case eNumberOfHoles.Holes_18
                    lblReservationNo.Text &= "18"
            End Select

            lblReservationNo.Text &= ") "
            If R_PlayerStatus <> ePlayerStatus.None Then
                Select Case R_PlayerStatus
                    Case ePlayerStatus.Reserve
                        lblReservationNo.Text &= "RV"
                    Case ePlayerStatus.CheckIn
                        lblReservationNo.Text &= "CI"
                    Case ePlayerStatus.CheckOut
                        lblReservationNo.Text &= "CO"
                End Select
            End If
        Else
            ' Reservation layout example: number "R001", status Reserve, type Regular, 18 holes
            ' and hole sequence 2 give "R001 (R18-2)". Both the number prefix and the type letter
            ' are skipped when the status is None.
            If R_ReservationStatus <> eReservationStatus.None Then lblReservationNo.Text = _ReservationNumber.Trim & " ("
            If R_ReservationStatus <> eReservationStatus.None Then
                Select Case R_ReservationType
                    Case eReservationType.Regular
                        lblReservationNo.Text &= "R"
                    Case eReservationType.Morning
                        lblReservationNo.Text &= "M"
                    Case eReservationType.Afternoon
                        lblReservationNo.Text &= "A"
                    Case eReservationType.Night
                        lblReservationNo.Text &= "N"
                    Case eReservationType.FullDay
                        lblReservationNo.Text &= "F"
                    Case eReservationType.FreeBlock
                        lblReservationNo.Text &= "B"
                End Select
            End If

            ' The hole count is appended even when the status is None, and then the label shows
            ' only "9" or "18".
            Select Case R_NumberOfHoles
                Case eNumberOfHoles.Holes_9
                    lblReservationNo.Text &= "9"
                Case eNumberOfHoles.Holes_18
                    lblReservationNo.Text &= "18"
                    If R_ReservationStatus <> eReservationStatus.None AndAlso R_HoleSequence > 0 Then lblReservationNo.Text &= "-" & R_HoleSequence.ToString.Trim & ")"
            End Select
        End If


        'third Line
        lblReservationType.Text = ""
        ' The third line shows the event name, or stays empty when it is blank.
        If Not String.IsNullOrWhiteSpace(_EventName) Then lblReservationType.Text = _EventName.Trim
    End Sub

    ''' <summary>
    ''' Builds the tooltip text again on every hover. Each line is a localized caption, one or two
    ''' tabs, " : " and a value, and lines are joined with vbLf so the owner-draw handlers can split
    ''' them into aligned columns. The passport, member, card and name rows appear only for Regular
    ''' reservations.
    ''' </summary>
    Private Sub R_TransparentPanel1_MouseHover(sender As Object, e As EventArgs) Handles R_TransparentPanel1.MouseHover
        ' Exceptions from the Try block are collected in loEx and rethrown together by
        ' ThrowExceptionIfErrors after it, so the tooltip is not updated when any step fails.
        Dim loEx As New R_Exception

        Try
            Dim lcToolTipText As String = ""
            Const NEWLINE As String = vbLf
            Const TAB As String = vbTab
            Dim lcRateType As String = ""

            Select Case _RateType
                Case eRateType.Regular
                    lcRateType = "Regular"
                Case eRateType.GroupFixed
                    lcRateType = "Group Fixed"
                Case eRateType.DiscCard
                    lcRateType = "Discount Card"
                Case eRateType.ByPlayer
                    lcRateType = "By Player"
            End Select
            If _ReservationType = eReservationType.Regular Then
                ' Captions are looked up for the current UI culture from the same resource set on
                ' every line.
                lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_PassportNo", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _PassportNo.Trim & NEWLINE
            End If

            ' Two tabs here and on the note line give these captions an empty middle column, which
            ' the draw handler then advances past.
            lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_Rate", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & TAB & " : " & RateCode.Trim & "-" & _RateName.Trim & NEWLINE
            lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_RateType", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & lcRateType.Trim & NEWLINE
            If _ReservationType = eReservationType.Regular Then
                lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_MemberId", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _MemberId.Trim & NEWLINE
                lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_DiscCardNo", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _DiscountCardNo.Trim & NEWLINE
                lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_PlayerFirstName", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _PlayerFirstName.Trim & NEWLINE
                lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_PlayerLastName", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _PlayerLastName.Trim & NEWLINE
            End If
            lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_ReservedBy", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _ReservedBy.Trim & NEWLINE
            lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_EventName", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & " : " & _EventName.Trim & NEWLINE
            lcToolTipText &= R_Utility.R_GetMessage("LanreNixResources", "TT_Note", Thread.CurrentThread.CurrentUICulture, "R_FrontEnd_msgrsc", False).Trim & TAB & TAB & " : " & _Note

            ' The text is attached to the sender, the panel that raised the hover, so the tooltip
            ' appears over that panel.
            _ToolTip.SetToolTip(DirectCast(sender, Control), lcToolTipText)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    Private Sub tooltip_Popup(sender As Object, e As PopupEventArgs)
        ' The text is split into lines at vbLf, and the column count is taken from the first
        ' line's tab segments.
        Dim loStrArr() = Me._ToolTip.GetToolTip(e.AssociatedControl).Split(vbLf)
        Dim lnWidth As Integer = 0
        Dim lnHeight As Integer = 0
        Const SPACE As Integer = 10
        Dim loFont As Font = Me.Font

        Try
            Using g As Graphics = Graphics.FromHwnd(Me.Handle)
                Dim lnWidthArr(loStrArr(0).Split(vbTab).Length - 1) As Single
                Dim lnHeightArr(loStrArr.Length - 1) As Single
                ' Records the widest segment for each column and the tallest segment for each
                ' line, the same measurements tooltip_Draw makes.
                For i As Integer = 0 To lnWidthArr.Length - 1
                    For k As Integer = 0 To loStrArr.Length - 1
                        Dim tmpStr As String = loStrArr(k).Split(vbTab)(i)
                        Dim size = g.MeasureString(tmpStr, loFont)
                        If size.Width > lnWidthArr(i) Then lnWidthArr(i) = size.Width
                        If size.Height > lnHeightArr(k) Then lnHeightArr(k) = size.Height
                    Next
                Next
                ' Example: column widths 80 and 120 with SPACE 10 give 80+120+10+2*10 = 230
                ' pixels. The height is the sum of the line heights plus 10.
                lnWidth = CInt(lnWidthArr.Sum) + SPACE + (SPACE * lnWidthArr.Length)
                lnHeight = CInt(lnHeightArr.Sum) + SPACE
            End Using
            ' Reached only when measuring succeeds. On any exception the empty Catch keeps the
            ' size the tooltip proposed.
            e.ToolTipSize = New Drawing.Size(lnWidth, lnHeight)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Paints the tooltip as aligned columns using the same measurements as tooltip_Popup. The
    ''' check in the loop below skips lines that have fewer tab segments than the current column.
    ''' </summary>
    Private Sub tooltip_Draw(sender As Object, e As DrawToolTipEventArgs)
        e.DrawBackground()
        e.DrawBorder()

        Try
            Dim loFont As Font = Me.Font
            Using loBrush As New SolidBrush(SystemColors.ControlText)
            Dim loStrArr() = e.ToolTipText.Split(vbLf)
            Dim lnWidthArr(loStrArr(0).Split(vbTab).Length - 1) As Single
            Dim lnHeightArr(loStrArr.Length - 1) As Single
            For i As Integer = 0 To lnWidthArr.Length - 1
                For k As Integer = 0 To loStrArr.Length - 1
                    Dim loParts() = loStrArr(k).Split(vbTab)
                    If i >= loParts.Length Then Continue For
                    Dim tmpStr As String = loParts(i)
                    Dim size = e.Graphics.MeasureString(tmpStr, loFont)
                    If size.Width > lnWidthArr(i) Then lnWidthArr(i) = size.Width
                    If size.Height > lnHeightArr(k) Then lnHeightArr(k) = size.Height
                Next
            Next

            Const SPACE As Single = 10
            ' Centers the block vertically: for bounds 200 pixels tall and lines totalling 150,
            ' the first line starts at 25.
            Dim lnTop As Single = (e.Bounds.Height - lnHeightArr.Sum) / 2
            Dim lnLeft As Single = SPACE
            For i As Integer = 0 To loStrArr.Length - 1
                Dim splitByTab() = loStrArr(i).Split(vbTab)
                ' Each line starts 3 pixels from the left, and each later column's x moves right
                ' by the widest segment of the previous column plus 10, so captions and values
                ' line up from line to line.
                Dim lnX As Single = 3
                For ii As Integer = 0 To splitByTab.Length - 1
                    e.Graphics.DrawString(splitByTab(ii), loFont, loBrush, lnX, lnTop)
                    lnX += lnWidthArr(ii) + lnLeft
                Next
                lnTop += lnHeightArr(i)
            Next
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles MouseDown despite its name. Ctrl+left toggles selection, right-click raises
    ''' R_ShowInfo, and the method ends by raising MouseClick for subscribers.
    ''' </summary>
    Private Sub R_TransparentPanel1_MouseClick(sender As Object, e As MouseEventArgs) Handles R_TransparentPanel1.MouseDown
        Dim lo_SlotInfo As C_SlotInfo
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' The equality test matches Ctrl alone, so Ctrl combined with Shift or Alt does
                ' not toggle.
                If Control.ModifierKeys = Keys.Control Then

                    ' Only Regular reservations that are not checked out can be selected.
                    If _ReservationType <> eReservationType.Regular Then
                        Exit Select
                    End If

                    'tambahan, jika sudah Check out komen ini tidak bisa di block
                    If _PlayerStatus = ePlayerStatus.CheckOut Then
                        Exit Select
                    End If

                    _IsSelected = Not _IsSelected

                    ' Toggling a slot clears any flight-level block and unblock selections in the
                    ' owner's shared state, un-highlighting each flight before its list is
                    ' emptied.
                    If ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Count > 0 Then
                        For Each loFlight As R_GolfFlight In ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights
                            loFlight.R_IsFlightSelected = False
                        Next
                        ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Clear()
                    End If

                    If ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Count > 0 Then
                        For Each loFlight As R_GolfFlight In ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights
                            loFlight.R_IsFlightSelected = False
                        Next
                        ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Clear()
                    End If

                    ' Repaints only this control, so the dotted frame changes before listeners of
                    ' R_MouseSelectedChanged react.
                    Invalidate(False) 'Force to paint ulang tidak perlu refresh semuanya hanya perlu di control saja
                    RaiseEvent R_MouseSelectedChanged(Me)
                End If
            Case Windows.Forms.MouseButtons.Right
                'tambahan untuk slot tidak bisa di show ke tampilan
                If _IsSelected Then
                    'Do nothing
                    Exit Select
                End If


                ' A right-click on a selected slot has already left the Select above without
                ' raising anything. Otherwise the current fields are copied into lo_SlotInfo for
                ' R_ShowInfo.
                lo_SlotInfo.HoleSequence = _HoleSequence
                lo_SlotInfo.NumberOfHoles = _NumberOfHoles
                lo_SlotInfo.ReservationName = _ReservationName
                lo_SlotInfo.ReservationNumber = _ReservationNumber
                lo_SlotInfo.ReservationStatus = _ReservationStatus
                lo_SlotInfo.ReservationType = _ReservationType
                lo_SlotInfo.IsSelected = _IsSelected
                lo_SlotInfo.PlayerSequence = _PlayerSequence
                lo_SlotInfo.PlayerStatus = _PlayerStatus
                RaiseEvent R_ShowInfo(lo_SlotInfo)
        End Select

        ' MouseClick is raised for every button, including the cases that left the Select early.
        MyBase.OnMouseClick(e)
    End Sub

    ''' <summary>
    ''' Paints after the base control. A red 10-pixel dot at x 105 marks a caddy request in caddy
    ''' mode, and a dotted 3-pixel red rectangle frames a selected slot, both layered over whatever
    ''' the base paint drew.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        If _IsCaddyAssignment AndAlso _IsCadyRequest Then
            e.Graphics.FillEllipse(Brushes.Red, New Rectangle(105, 0, 10, 10))
        End If

        If _IsSelected Then
            Using loPen As New Pen(Color.Red, 3)
                loPen.DashStyle = Drawing2D.DashStyle.Dot
                e.Graphics.DrawRectangle(loPen, New Rectangle(0, 0, Me.Width - 2, Me.Height - 2))
            End Using
        End If
    End Sub
End Class
