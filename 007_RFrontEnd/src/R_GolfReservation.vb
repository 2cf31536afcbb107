' Hosts a scrollable list of tee-time rows for golf reservations and turns their mouse, drag and
' block events into public events that a host form handles. R_AddFlights builds one R_Golf2Course
' per DTO into pnlMain and keys each row by tee time in _Golf2CourseColl; R_Update2Course later
' replaces the flights of one row in place. Right clicks on rows arrive through _OnFlightInfo,
' _OnSlotInfo and _OnBlockUnBlockAction. These store their data in shared fields (_CellParameters,
' _SlotParameter, _BlockParameter, _PrintParameter, _RefreshParameter) and show the context menu,
' and _MenuClick and _AgentClick then raise events from those fields, so an info handler must run
' before its matching menu click. Selection state lives in _GlobalGolfVariable, and most handlers
' save the vertical scroll value before raising an event and write it back afterwards.
#Region " Imports "
Imports R_Common
Imports R_FrontEnd.R_GolfFlight
Imports R_FrontEnd.R_GolfSlot
Imports R_FrontEnd.R_Golf2Course
Imports R_FrontEnd.R_GolfReservation
Imports System.ComponentModel

#End Region

Public Class R_GolfReservation
    Implements ISupportInitialize

#Region " Variabel "
    ''' <summary>
    ''' Shared selection and display state. The handlers here read and clear its selected-flight
    ''' lists, R_AddFlights sets its display mode and fills its agent list, and R_RefreshAll checks
    ''' that its selections are empty before refreshing.
    ''' </summary>
    Friend _GlobalGolfVariable As R_IGlobalGolfVariable
    ''' <summary>
    ''' Number of rows that hold at least one flight, not the number of flights: each row adds 1
    ''' when its Count(AllFlight) is above zero. With three rows of which two hold flights, the
    ''' value is 2. _OnFlightInfo offers the full-day menu item only while the value is 0.
    ''' </summary>
    Private _TotalLifeFlight As Integer
    ''' <summary>
    ''' Rows keyed by tee time after Trim and ToUpper, so a DTO tee time with stray spaces or
    ''' different case maps to the same key. R_AddFlights fills the dictionary, R_Update2Course
    ''' looks rows up in it, and R_RemoveAllFlight empties it.
    ''' </summary>
    Private _Golf2CourseColl As Dictionary(Of String, R_Golf2Course)
    ''' <summary>
    ''' When True, right clicks on cells raise R_CellRightClick instead of opening the menu, and so
    ''' do right clicks on slots outside caddy-assignment mode, raising R_SlotRightClick. The block
    ''' menu then offers walk-in items in place of regular reservations. The flag is also copied
    ''' onto every DTO.
    ''' </summary>
    Private _IsRightClickOverwrite As Boolean
    ''' <summary>
    ''' Copied to every new row in R_AddFlights. The constructor and the R_IsSwapWarning setter only
    ''' ever store False here.
    ''' </summary>
    Private _IsSwapWarning As Boolean

#End Region
    ''' <summary>
    ''' One balloon tooltip shared by all rows; R_AddFlights hands the same instance to each new
    ''' R_Golf2Course.
    ''' </summary>
    Private _ToolTip As ToolTip
    ''' <summary>
    ''' Left-course maintenance state, taken from the first DTO in R_AddFlights that has a left
    ''' flight. It is then stamped on every later left flight and on the left flight passed to
    ''' R_Update2Course.
    ''' </summary>
    Private _IsLeftCourseMaintenance As Boolean
    ''' <summary>
    ''' Right-course counterpart of _IsLeftCourseMaintenance, set and applied the same way.
    ''' </summary>
    Private _isRightCourseMaintenance As Boolean
    ''' <summary>
    ''' Property untuk implementasi iscaddy assignment
    ''' </summary>
    ''' <remarks></remarks>
    Public Property R_IsCaddyAssignment As Boolean

#Region " Property "
#Region " Sollania Color Status "
    ''' <summary>
    ''' The colour and font-colour properties below are grouped under this category in the property
    ''' grid; their initializers give the defaults.
    ''' </summary>
    <CategoryAttribute("Sollania_Color_Status")> _
    Public Property R_ColorReserve As Color = Color.FromArgb(235, 241, 222)
    <CategoryAttribute("Sollania_Color_Status")> _
    Public Property R_FontColorReserve As Color = Color.Black
    <CategoryAttribute("Sollania_Color_Status")> _
    Public Property R_ColorCheckIn As Color = Color.FromArgb(136, 244, 65)
    <CategoryAttribute("Sollania_Color_Status")> _
    Public Property R_FontColorCheckIn As Color = Color.Black
    <CategoryAttribute("Sollania_Color_Status")> _
    Public Property R_ColorCheckOut As Color = Color.FromArgb(242, 220, 219)
    <CategoryAttribute("Sollania_Color_Status")> _
    Public Property R_FontColorCheckOut As Color = Color.Black
#End Region

    ''' <summary>
    ''' Property untuk Mengga
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property R_IsRightClickOverwrite() As Boolean
        Get
            Return _IsRightClickOverwrite
        End Get
        Set(ByVal Value As Boolean)
            _IsRightClickOverwrite = Value
        End Set
    End Property

    ''' <summary>
    ''' Because of these accessors, rows built by R_AddFlights always receive False for
    ''' _IsSwapWarning, whatever a caller assigns.
    ''' </summary>
    Public Property R_IsSwapWarning As Boolean
        Get
            Return False 'Always false
        End Get
        Set(value As Boolean)
            _IsSwapWarning = False 'Always set to false
        End Set
    End Property
#End Region

#Region " Event & Method "
    ''' <summary>
    ''' The menu-click events below are raised from data captured by the right-click handler that
    ''' opened the menu, not from the menu item itself.
    ''' </summary>
    Public Event R_SlotMenuClick(ByVal peMenuId As eMenuId, ByVal poSlotParameter As R_SlotParameter)
    Public Event R_ReservationMenuClick(ByVal peMenuId As eMenuId, ByVal poCellParameters As List(Of R_CellParameter))
    Public Event R_ReservationButtonClick(ByVal poCellParameter As R_CellParameter)
    Public Event R_CaddyAssignmentButtonClick(ByVal poCaddyAssignmentParameter As R_CaddyAssignmentParameter)
    Public Event R_RefreshMenuClick(ByVal peMenuId As eMenuId, ByVal poRefreshParameter As R_RefreshParameter)
    ''' <summary>
    ''' plCancel travels by reference from the row through _OnDragDropAction. A handler sets it True
    ''' to cancel, which also leaves the current selection untouched.
    ''' </summary>
    Public Event R_DragDropAction(ByVal poDragFromInfo As R_DragFromInfo, ByVal poDropToInfo As R_DropToInfo, ByRef plCancel As Boolean)
    ''' <summary>
    ''' Same cancel contract as R_DragDropAction, applied through _OnSwapAction.
    ''' </summary>
    Public Event R_SwapAction(ByVal poSwapFromInfo As R_SwapFromInfo, ByVal poSwapToInfo As R_SwapToInfo, ByRef plCancel As Boolean)
    Public Event R_SlotRightClick(ByVal poSlotParameter As R_SlotParameter)
    Public Event R_CellRightClick(ByVal poCellParameters As List(Of R_CellParameter))
    ''' <summary>
    ''' Raised by R_AddFlights with a cleared list that handlers fill. Each agent added becomes a
    ''' sub-item of the Blocking menu when the menu is built.
    ''' </summary>
    Public Event R_LoadAgent(ByVal poAgents As List(Of R_AgentDTO))
    Public Event R_BlockingAction(ByVal poBlockingParameters As List(Of R_BlockingParameter))
    ''' <summary>
    ''' Cells targeted by the next reservation menu click, filled by _OnFlightInfo or by a block
    ''' selection in _OnBlockUnBlockAction. It is cleared at the end of every _MenuClick and stays
    ''' Nothing until one of those handlers first runs.
    ''' </summary>
    Dim _CellParameters As List(Of R_CellParameter)
    Public Event R_PrintMenuClick(ByVal peMenuId As eMenuId, ByVal poPrintParameter As R_PrintParameter)

#End Region

#Region "Instantiate Method"

    ''' <summary>
    ''' Rebuilt by _InstantiateContextMenu on each R_AddFlights call. Because the field is declared
    ''' WithEvents, its Popup and Collapse handlers follow each new instance and keep llIdle
    ''' current.
    ''' </summary>
    Private WithEvents _MnuCtxMenuRoom As ContextMenu
    Private _mnuSlotShowReservation, _mnuSlotShowPlayer, _mnuSlotMoveFlight, _mnuSlotMovePlayer As MenuItem
    Private _mnuCellNewRegularReservation, _mnuCellNewHalfDayMorning, _mnuCellNewHalfDayAfternoon As MenuItem
    Private _mnuCellNewHalfDayNight, _mnuCellNewFullDay As MenuItem
    Private _mnuCellNewRegularReservation9, _mnuCellNewHalfDayMorning9, _mnuCellNewHalfDayAfternoon9 As MenuItem
    Private _mnuCellNewHalfDayNight9 As MenuItem
    ''' <summary>
    ''' These New instances are replaced in _InstantiateContextMenu, like every other menu field
    ''' here.
    ''' </summary>
    Dim _mnuRefreshAll As New MenuItem
    Private _mnuBlocking, _mnuUnBlocking As New MenuItem

    Private _mnuWalkInGuest, _mnuWalkInGuest9 As MenuItem
    Private _mnuPrint As MenuItem
#End Region
    ''' <summary>
    ''' Sets up the empty row dictionary, scroll steps and shared tooltip before any rows exist.
    ''' R_AddFlights later resets SmallChange by display mode, while LargeChange stays at 91.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        InitializeComponent()
        _TotalLifeFlight = 0
        _Golf2CourseColl = New Dictionary(Of String, R_Golf2Course)
        pnlMain.SetAutoScrollMargin(0, 0)
        _IsRightClickOverwrite = False
        _IsSwapWarning = False
        pnlMain.VerticalScroll.SmallChange = 91
        pnlMain.VerticalScroll.LargeChange = 91

        _ToolTip = New ToolTip
        _ToolTip.IsBalloon = True
        _ToolTip.InitialDelay = 100
        _ToolTip.ReshowDelay = 50
        _ToolTip.AutoPopDelay = 5000


        ' Created only when not already set, with this control passed to the R_GlobalGolfVariable
        ' constructor.
        If _GlobalGolfVariable Is Nothing Then
            _GlobalGolfVariable = New R_GlobalGolfVariable(Me)
        End If
    End Sub
#Region " iSupportIntialize Implemenrtation "
    ''' <summary>
    ''' BeginInit and EndInit are both empty, so bracketing initialization with them has no effect
    ''' on this control.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub
#End Region

#Region " Scroll "
    ''' <summary>
    ''' Scroll R_Golf2Course by index
    ''' </summary>
    ''' <param name="index">index to scroll</param>
    Public Sub R_ScrollByIndex(ByVal index As Integer)

        ' index is a position in pnlMain.Controls, which R_AddFlights fills in DTO order. An index
        ' outside that range throws from the controls collection.
        Dim poControl As Control = Me.pnlMain.Controls(index)
        ' Location is relative to the scrolled view, and AutoScrollPosition reads back negative,
        ' so subtracting it gives the absolute position. For example, a control shown at Y 50
        ' while AutoScrollPosition.Y is -200 sits at 250. With a top margin of 3, setting
        ' AutoScrollPosition to 247 brings the control's margin edge to the top.
        Dim poPoint As Point = poControl.Location - _
                                   New Size(Me.pnlMain.AutoScrollPosition)
        ' Backing off the margin keeps the control's margin in view instead of clipping it at the
        ' top edge.
        poPoint -= New Size(poControl.Margin.Left, poControl.Margin.Top)
        Me.pnlMain.AutoScrollPosition = poPoint
        poControl.Focus()

    End Sub
    ''' <summary>
    ''' Scroll R_Golf2Course by teetime
    ''' </summary>
    ''' <param name="pcTeetime">teetime</param>
    Public Sub R_ScrollByTeeTime(ByVal pcTeetime As String)

        ' The match uses trimmed text and is case-sensitive, unlike the upper-cased keys of
        ' _Golf2CourseColl.
        Dim loControlColl As IEnumerable(Of R_Golf2Course) = _
         (From lcon As R_Golf2Course In Me.pnlMain.Controls.OfType(Of R_Golf2Course)() _
          Where lcon.R_TeeTime.Trim().Equals(pcTeetime.Trim()))

        ' An unknown tee time shows a message box and leaves the scroll position unchanged.
        If loControlColl.Count <= 0 Then
            MsgBox("Teetime " & pcTeetime.Trim() & " not available")
            Exit Sub
        End If

        Dim poControl As R_Golf2Course = loControlColl.First()
        ' Same absolute-position arithmetic as R_ScrollByIndex, applied to the first row with that
        ' tee time.
        Dim poPoint As Point = poControl.Location - _
                               New Size(Me.pnlMain.AutoScrollPosition)
        poPoint -= New Size(poControl.Margin.Left, poControl.Margin.Top)
        Me.pnlMain.AutoScrollPosition = poPoint
        poControl.Focus()

    End Sub

    ''' <summary>
    ''' Raw vertical scroll value. Handlers read it before raising events and write it back
    ''' afterwards to put the view where it was.
    ''' </summary>
    Public Property R_ScrollPosition() As Integer
        Get
            Return Me.pnlMain.VerticalScroll.Value
        End Get
        Set(ByVal Value As Integer)
            Me.pnlMain.VerticalScroll.Value = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Update all control with specified 2Course Object
    ''' </summary>
    ''' <param name="poDTO2Course">Flight object</param>
    ''' <remarks></remarks>
    Public Sub R_Update2Course(ByVal poDTO2Course As R_GolfDTO2Course)
        ' Only updates an existing row: a null DTO, or a tee time that R_AddFlights did not load,
        ' is ignored, so new tee times need a full R_AddFlights.
        If poDTO2Course Is Nothing Then Exit Sub
        Dim lc2Teetime As String = poDTO2Course.TeeTime.Trim().ToUpper()
        If Not _Golf2CourseColl.ContainsKey(lc2Teetime) Then Exit Sub

        ' Stamps the same flags that R_AddFlights applies to each DTO, so the replaced row behaves
        ' like its neighbours.
        poDTO2Course._IsCaddyAssignment = Me.R_IsCaddyAssignment
        poDTO2Course._IsRightClickOverwrite = _IsRightClickOverwrite

        ' Course maintenance comes from this control rather than the incoming DTO, so the column
        ' state fixed at load time wins.
        If Not poDTO2Course.LeftFlight Is Nothing Then
            poDTO2Course.LeftFlight.IsMaintenance = _IsLeftCourseMaintenance
        End If

        If (Not poDTO2Course.RightFlight Is Nothing) Then
            poDTO2Course.RightFlight.IsMaintenance = Me._isRightCourseMaintenance
        End If

        ' The row's old contribution to _TotalLifeFlight is removed first and its new one added
        ' after R_AddFlight. A row holding flights that becomes empty lowers the count by 1, and
        ' an empty row that gains flights raises it by 1.
        Dim po2Course As R_Golf2Course = _Golf2CourseColl(lc2Teetime)

        'Remove control
        _TotalLifeFlight -= IIf(po2Course.Count(eWhichFlight.AllFlight) > 0, 1, 0)
        ' Handlers are detached before the flights change and reattached afterwards, keeping
        ' exactly one subscription of each per row.
        _Remove2CourseHandler(po2Course)
        po2Course.R_RemoveFlight(eWhichFlight.AllFlight)

        'Add control
        po2Course.R_AddFlight(poDTO2Course)
        _TotalLifeFlight += IIf(po2Course.Count(eWhichFlight.AllFlight) > 0, 1, 0)
        _Add2CourseHandler(po2Course)
    End Sub

    ''' <summary>
    ''' Chosen in R_AddFlights and stored in _GlobalGolfVariable. It also sets the scroll step: 28
    ''' for Simple and 54 for Normal.
    ''' </summary>
    Public Enum eDisplayMode
        Normal = 1
        Simple = 2
    End Enum

    ''' <summary>
    ''' Add flights to be display in one page, parent is panel, and the flights is control added use parent
    ''' </summary>
    ''' <param name="poDTO2Courses">Flights object</param>
    ''' <remarks></remarks>
    Public Sub R_AddFlights(ByVal poDTO2Courses As List(Of R_GolfDTO2Course), Optional ByVal peDisplayMode As eDisplayMode = eDisplayMode.Normal)
        ' Full reload. Stale selections are dropped first because the rows holding them are about
        ' to be disposed by R_RemoveAllFlight.
        Me._CleanGlobalVarCollection()

        _GlobalGolfVariable.R_DisplayMode = peDisplayMode

        ' SmallChange is also the distance tmrScroll moves on each tick while something is dragged
        ' over the scroll strips.
        If peDisplayMode = eDisplayMode.Simple Then
            pnlMain.VerticalScroll.SmallChange = 28
        Else
            pnlMain.VerticalScroll.SmallChange = 54
        End If



        ' Agents must be loaded before _InstantiateContextMenu, which builds one Blocking sub-item
        ' per agent from this list.
        _GlobalGolfVariable.R_Agents.Clear()
        RaiseEvent R_LoadAgent(_GlobalGolfVariable.R_Agents)
        _InstantiateContextMenu()

        R_RemoveAllFlight()

        Dim po2Course As R_Golf2Course
        ' The first DTO with a left (or right) flight names that column's label and fixes its
        ' maintenance flag; later DTOs get the flag copied onto their flights. If that first left
        ' flight is under maintenance, the label gains " (Maintenance)" and every later left
        ' flight is marked the same.
        Dim lcLeftCourseLoaded As Boolean = False
        Dim lcRightCourseLoaded As Boolean = False
        For Each po2CourseDTO As R_GolfDTO2Course In poDTO2Courses
            po2CourseDTO._IsCaddyAssignment = Me.R_IsCaddyAssignment
            po2CourseDTO._IsRightClickOverwrite = _IsRightClickOverwrite

            If lcLeftCourseLoaded Then
                If Not po2CourseDTO.LeftFlight Is Nothing Then
                    po2CourseDTO.LeftFlight.IsMaintenance = _IsLeftCourseMaintenance
                End If
            Else
                If Not (po2CourseDTO.LeftFlight Is Nothing) Then
                    lblLeftCourse.Text = po2CourseDTO.LeftFlight.CourseName
                    _IsLeftCourseMaintenance = po2CourseDTO.LeftFlight.IsMaintenance
                    If _IsLeftCourseMaintenance Then
                        lblLeftCourse.Text = lblLeftCourse.Text.Trim() & " (Maintenance)"
                    End If

                    lcLeftCourseLoaded = True
                End If
            End If

            If lcRightCourseLoaded Then
                If Not (po2CourseDTO.RightFlight Is Nothing) Then
                    po2CourseDTO.RightFlight.IsMaintenance = Me._isRightCourseMaintenance
                End If

            Else
                If Not (po2CourseDTO.RightFlight Is Nothing) Then
                    lblRightCourse.Text = po2CourseDTO.RightFlight.CourseName
                    Me._isRightCourseMaintenance = po2CourseDTO.RightFlight.IsMaintenance
                    If Me._isRightCourseMaintenance Then
                        lblRightCourse.Text = lblRightCourse.Text & " (Maintenance)"
                    End If
                    lcRightCourseLoaded = True
                End If

            End If

            ' Each row gets this control as its owner, plus the shared tooltip and swap-warning
            ' flag, before its flights are added.
            po2Course = New R_Golf2Course(Me)
            po2Course._ToolTip = _ToolTip
            po2Course._IsSwapWarning = _IsSwapWarning

            po2Course.R_AddFlight(po2CourseDTO)

            ' A row counts toward _TotalLifeFlight only if R_AddFlight left it with at least one
            ' flight.
            _TotalLifeFlight += IIf(po2Course.Count(eWhichFlight.AllFlight) > 0, 1, 0)
            _Add2CourseHandler(po2Course)
            ' Tee times must be unique after trimming and upper-casing, because Dictionary.Add
            ' throws ArgumentException on a duplicate key.
            _Golf2CourseColl.Add(po2CourseDTO.TeeTime.ToUpper().Trim(), po2Course)
            ' Rows are added in list order, which is the order that R_ScrollByIndex indexes.
            Me.pnlMain.Controls.Add(po2Course)
        Next

    End Sub

    ''' <summary>
    ''' Free all flight object added using method "R_AddFlights" and Clear the collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub R_RemoveAllFlight()
        ' Walks backwards because RemoveAt shifts later indices down; a forward walk would skip
        ' every other row.
        Dim pnllngth As Integer = pnlMain.Controls.Count
        If pnllngth > 0 Then
            Dim po2Course As R_Golf2Course
            For ii As Integer = pnllngth - 1 To 0 Step -1

                ' Every control in pnlMain is expected to be an R_Golf2Course, since CType throws
                ' InvalidCastException for anything else.
                po2Course = CType(pnlMain.Controls(ii), R_Golf2Course)
                _Remove2CourseHandler(po2Course)
                po2Course.R_RemoveFlight(eWhichFlight.AllFlight)
                ' R_TeeTime is not normalized here the way the keys are, so the final Clear
                ' empties the dictionary whatever this removal matched.
                If _Golf2CourseColl.ContainsKey(po2Course.R_TeeTime) Then
                    _Golf2CourseColl.Remove(po2Course.R_TeeTime)
                End If
                Me.pnlMain.Controls.RemoveAt(ii)
                ' The row is disposed only after it has left pnlMain and its handlers have been
                ' removed.
                po2Course.Dispose()

            Next
            po2Course = Nothing
        End If
        ' The count and both collections are reset even when the panel was already empty.
        _TotalLifeFlight = 0
        _Golf2CourseColl.Clear()
        pnlMain.Controls.Clear()
    End Sub

#Region " Add Remove R_Golf2Course EventHandler "
    ''' <summary>
    ''' Routes all seven row events to this control's handlers. Every call must be paired with
    ''' _Remove2CourseHandler, because a second AddHandler on the same row would deliver each event
    ''' twice.
    ''' </summary>
    Private Sub _Add2CourseHandler(ByVal po2Course As R_Golf2Course)
        AddHandler po2Course.R_FlightInfo, AddressOf _OnFlightInfo
        AddHandler po2Course.R_FlightButton, AddressOf _OnFlightButton
        AddHandler po2Course.R_CaddyAssignment, AddressOf _OnCaddyAssignment
        AddHandler po2Course.R_DragDropAction, AddressOf _OnDragDropAction
        AddHandler po2Course.R_SwapAction, AddressOf _OnSwapAction
        AddHandler po2Course.R_SlotInfo, AddressOf _OnSlotInfo
        AddHandler po2Course.R_BlockUnBlockAction, AddressOf _OnBlockUnBlockAction
    End Sub

    Private Sub _Remove2CourseHandler(ByVal po2Course As R_Golf2Course)
        RemoveHandler po2Course.R_FlightInfo, AddressOf _OnFlightInfo
        RemoveHandler po2Course.R_FlightButton, AddressOf _OnFlightButton
        RemoveHandler po2Course.R_CaddyAssignment, AddressOf _OnCaddyAssignment
        RemoveHandler po2Course.R_DragDropAction, AddressOf _OnDragDropAction
        RemoveHandler po2Course.R_SwapAction, AddressOf _OnSwapAction
        RemoveHandler po2Course.R_SlotInfo, AddressOf _OnSlotInfo
        RemoveHandler po2Course.R_BlockUnBlockAction, AddressOf _OnBlockUnBlockAction
    End Sub
#End Region

    ''' <summary>
    ''' Forgets block, unblock, slot and cell selections without un-highlighting them. It is called
    ''' from R_AddFlights just before the rows are rebuilt.
    ''' </summary>
    Private Sub _CleanGlobalVarCollection()
        If Not _GlobalGolfVariable Is Nothing Then
            With _GlobalGolfVariable
                .R_BlockSelectedGolfFlights.Clear()
                .R_UnBlockSelectedGolfFlights.Clear()
                .R_SelectedSlotFlight = Nothing
                .R_SelectedCellFlights.Clear()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Creates a fresh menu holding every item at once. The right-click handlers hide all items
    ''' with _InvisibleMenuItem and then show only those that apply. Captions come from resources,
    ''' and each item's Tag carries its eMenuId for _MenuClick.
    ''' </summary>
    Private Sub _InstantiateContextMenu()
        _MnuCtxMenuRoom = New ContextMenu

        _mnuSlotShowReservation = _AddMenuItem(_GetResources("_ShowReservation"), eMenuId.ShowReservation)
        _mnuSlotShowPlayer = _AddMenuItem(_GetResources("_ShowPlayer"), eMenuId.ShowPlayer)
        _mnuSlotMoveFlight = _AddMenuItem(_GetResources("_MoveFlight"), eMenuId.MoveFlight)
        _mnuSlotMovePlayer = _AddMenuItem(_GetResources("_MovePlayer"), eMenuId.MovePlayer)

        _mnuCellNewRegularReservation = _AddMenuItem(_GetResources("_NewRegularReservation"), eMenuId.NewRegularReservation)
        _mnuCellNewHalfDayMorning = _AddMenuItem(_GetResources("_NewHalfDayMorning"), eMenuId.NewHalfDayMorning)
        _mnuCellNewHalfDayAfternoon = _AddMenuItem(_GetResources("_NewHalfDayAfternoon"), eMenuId.NewHalfDayAfternoon)
        _mnuCellNewHalfDayNight = _AddMenuItem(_GetResources("_NewHalfDayNight"), eMenuId.NewHalfDayNight)
        _mnuCellNewFullDay = _AddMenuItem(_GetResources("_NewFullDay"), eMenuId.NewFullDay)

        _mnuCellNewRegularReservation9 = _AddMenuItem(_GetResources("_NewRegularReservation9"), eMenuId.NewRegularReservation9)
        _mnuCellNewHalfDayMorning9 = _AddMenuItem(_GetResources("_NewHalfDayMorning9"), eMenuId.NewHalfDayMorning9)
        _mnuCellNewHalfDayAfternoon9 = _AddMenuItem(_GetResources("_NewHalfDayAfternoon9"), eMenuId.NewHalfDayAfternoon9)
        _mnuCellNewHalfDayNight9 = _AddMenuItem(_GetResources("_NewHalfDayNight9"), eMenuId.NewHalfDayNight9)

        _mnuRefreshAll = _AddMenuItem(_GetResources("_Refresh"), eMenuId.RefreshAll)

        _mnuBlocking = _AddMenuItem(_GetResources("_Blocking"), eMenuId.Blocking)
        _mnuUnBlocking = _AddMenuItem(_GetResources("_UnBlocking"), eMenuId.UnBlocking)
        ' Agent items hang under Blocking with the trimmed agent name as caption and the trimmed
        ' agent id as Tag. They go to _AgentClick rather than _MenuClick because their Tag is a
        ' string, not an eMenuId.
        For Each lrAgent As R_AgentDTO In _GlobalGolfVariable.R_Agents
            _AddAgentItem(_mnuBlocking,
                          lrAgent.AgentName.Trim(),
                          lrAgent.AgentId.Trim())
        Next

        _mnuWalkInGuest = _AddMenuItem(_GetResources("_WalkInGuest"), eMenuId.WalkInGuest)
        _mnuWalkInGuest9 = _AddMenuItem(_GetResources("_WalkInGuest9"), eMenuId.WalkInGuest9)
        _mnuPrint = _AddMenuItem(_GetResources("_Print"), eMenuId.Print)

    End Sub

    ''' <summary>
    ''' Looks up a caption by its id through R_Utility.R_GetMessage in the R_FrontEnd_msgrsc
    ''' resource set.
    ''' </summary>
    Private Function _GetResources(ByVal pcResourcesId As String) As String
        Return R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), pcResourcesId, Nothing, "R_FrontEnd_msgrsc")
    End Function

    ''' <summary>
    ''' Adds a top-level item to the current _MnuCtxMenuRoom, so the menu must be created before
    ''' this is called.
    ''' </summary>
    Private Function _AddMenuItem(ByVal lcCaption As String, ByVal leMenuId As eMenuId) As MenuItem
        ''get menu resources
        Dim loMenuSlot As New MenuItem(lcCaption)

        loMenuSlot.Tag = leMenuId

        _MnuCtxMenuRoom.MenuItems.Add(loMenuSlot)

        AddHandler loMenuSlot.Click, AddressOf _MenuClick
        Return loMenuSlot
    End Function

    ''' <summary>
    ''' Agent sub-items are attached to the given parent item rather than to the menu root.
    ''' </summary>
    Private Sub _AddAgentItem(ByVal loParentMenu As MenuItem, ByVal lcAgentNm As String, ByVal lcAgentId As String)
        ''get menu resources
        Dim loMenuSlot As New MenuItem(lcAgentNm)

        loMenuSlot.Tag = lcAgentId.Trim()

        loParentMenu.MenuItems.Add(loMenuSlot)

        AddHandler loMenuSlot.Click, AddressOf _AgentClick
    End Sub

    ''' <summary>
    ''' Finishes a block. Every parameter captured by _OnBlockUnBlockAction gets the chosen agent's
    ''' id, the list is raised through R_BlockingAction, and the block selection is then
    ''' un-highlighted and cleared. _OnBlockUnBlockAction must have run first so that
    ''' _BlockParameter exists.
    ''' </summary>
    Private Sub _AgentClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim llVertPosition As Integer

        'Local Variable
        Dim llist_blockingParam As New List(Of R_BlockingParameter)
        Dim lc_blokingParam As R_BlockingParameter

        'Scroll Fixed
        llVertPosition = pnlMain.VerticalScroll.Value

        'Temp list blocking parameter should new object
        For Each lc_blokingParam In _BlockParameter
            ' R_BlockingParameter is a structure, so the loop variable is a copy. Setting AgentId
            ' changes only the copy added to the new list, which is why that list, not
            ' _BlockParameter, is raised.
            lc_blokingParam.AgentId = sender.tag.ToString.Trim
            llist_blockingParam.Add(lc_blokingParam)
        Next

        'After populated, raise the event
        RaiseEvent R_BlockingAction(llist_blockingParam)
        'Clear the collections
        _BlockParameter.Clear()

        'Clear the selected gold flights
        For Each lcflight In _GlobalGolfVariable.R_BlockSelectedGolfFlights
            lcflight.R_IsFlightSelected = False
        Next

        _GlobalGolfVariable.R_BlockSelectedGolfFlights.Clear()

        'scroll atur
        R_ScrollPosition = llVertPosition



    End Sub

    ''' <summary>
    ''' Hides top-level items only; agent sub-items keep their state and appear whenever Blocking is
    ''' visible.
    ''' </summary>
    Private Sub _InvisibleMenuItem()
        For Each lcItem As MenuItem In _MnuCtxMenuRoom.MenuItems
            lcItem.Visible = False
        Next
    End Sub
    ''' <summary>
    ''' Dispatches on the item's eMenuId Tag using the parameters stored by the last right-click
    ''' handler. Slot items send _SlotParameter, reservation items send copies of _CellParameters,
    ''' and refresh, unblock and print send their own stored parameters. Afterwards it clears
    ''' _CellParameters and every slot and cell selection, whichever item was chosen.
    ''' </summary>
    Private Sub _MenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim llVertPosition As Integer
        llVertPosition = Me.pnlMain.VerticalScroll.Value
        ' The Blocking item itself has no case here, so nothing is raised for it; blocking happens
        ' through the agent sub-items and _AgentClick.
        Select Case CType(sender.tag, eMenuId)
            Case eMenuId.ShowReservation
                RaiseEvent R_SlotMenuClick(eMenuId.ShowReservation, _SlotParameter)
            Case eMenuId.ShowPlayer
                RaiseEvent R_SlotMenuClick(eMenuId.ShowPlayer, _SlotParameter)
            Case eMenuId.MoveFlight
                RaiseEvent R_SlotMenuClick(eMenuId.MoveFlight, _SlotParameter)
            Case eMenuId.MovePlayer
                RaiseEvent R_SlotMenuClick(eMenuId.MovePlayer, _SlotParameter)

            ' Regular reservation and walk-in share this 18-hole path. They also end a block
            ' selection, because _OnBlockUnBlockAction offers these items for blocked flights.
            Case eMenuId.NewRegularReservation, eMenuId.WalkInGuest
                Dim loCellParams As New List(Of R_CellParameter)
                ' Each loop variable is a structure copy, so NumberOfHoles is set only on the copy
                ' added to loCellParams, and _CellParameters keeps its original values.
                For Each lrCellParam As R_CellParameter In _CellParameters
                    'This part  is temporary, based on meeting tanggal 6 sep 2010
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_18
                    loCellParams.Add(lrCellParam)
                Next
                ' The list handed to handlers is cleared once they return, so a handler must copy
                ' any entries it needs later.
                RaiseEvent R_ReservationMenuClick(sender.tag, loCellParams)
                loCellParams.Clear()

                For Each loflight In _GlobalGolfVariable.R_BlockSelectedGolfFlights
                    loflight.R_IsFlightSelected = False
                Next

                _GlobalGolfVariable.R_BlockSelectedGolfFlights.Clear()

            ' The half-day, full-day and free-block cases, like the regular ones, pass copies of the
            ' selected cells carrying the hole count each case sets.
            Case eMenuId.NewHalfDayMorning
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    'This part  is temporary, based on meeting tanggal 6 sep 2010
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_18
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewHalfDayMorning, loCellParams)
            Case eMenuId.NewHalfDayAfternoon
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    'This part  is temporary, based on meeting tanggal 6 sep 2010
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_18
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewHalfDayAfternoon, loCellParams)
            Case eMenuId.NewHalfDayNight
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    'This part  is temporary, based on meeting tanggal 6 sep 2010
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_18
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewHalfDayNight, loCellParams)
            Case eMenuId.NewFullDay
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    'This part  is temporary, based on meeting tanggal 6 sep 2010

                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_18
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewFullDay, loCellParams)

            ' Same as the 18-hole regular path, except each copy is marked with 9 holes.
            Case eMenuId.NewRegularReservation9, eMenuId.WalkInGuest9
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_9
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(sender.tag, loCellParams)
                loCellParams.Clear()

                For Each loflight In _GlobalGolfVariable.R_BlockSelectedGolfFlights
                    loflight.R_IsFlightSelected = False
                Next

                _GlobalGolfVariable.R_BlockSelectedGolfFlights.Clear()

            Case eMenuId.NewHalfDayMorning9
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_9
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewHalfDayMorning9, loCellParams)
            Case eMenuId.NewHalfDayAfternoon9
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_9
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewHalfDayAfternoon9, loCellParams)
            Case eMenuId.NewHalfDayNight9
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_9
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewHalfDayNight9, loCellParams)

            Case eMenuId.NewFreeBlock
                Dim loCellParams As New List(Of R_CellParameter)
                For Each lrCellParam As R_CellParameter In _CellParameters
                    lrCellParam.NumberOfHoles = eNumberOfHoles.Holes_18
                    loCellParams.Add(lrCellParam)
                Next
                RaiseEvent R_ReservationMenuClick(eMenuId.NewFreeBlock, loCellParams)
#Region "Refresh all"
            ' _RefreshParameter holds the course, date and tee time from the last slot right click
            ' or single-cell right click that stored them.
            Case eMenuId.RefreshAll
                RaiseEvent R_RefreshMenuClick(eMenuId.RefreshAll, _RefreshParameter)
#End Region
#Region "Unblocking"
            ' Unblock raises _BlockParameter itself and then clears it, so handlers see the
            ' entries only during the event. Each AgentId was taken from its flight by
            ' _OnBlockUnBlockAction.
            Case eMenuId.UnBlocking
                'After populated, raise the event
                RaiseEvent R_BlockingAction(_BlockParameter)
                'Clear the collections
                _BlockParameter.Clear()
                'Clear the selected gold flights
                For Each lcflight In _GlobalGolfVariable.R_UnBlockSelectedGolfFlights
                    lcflight.R_IsFlightSelected = False
                Next
                'clear the global colection
                _GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Clear()

#End Region
            ' Print sends the flight data that _OnSlotInfo or _OnFlightInfo stored in
            ' caddy-assignment mode.
            Case eMenuId.Print
                RaiseEvent R_PrintMenuClick(eMenuId.Print, _PrintParameter)
        End Select

        ' _CellParameters stays Nothing until a cell or block right click has happened, hence the
        ' check.
        If Not _CellParameters Is Nothing Then
            _CellParameters.Clear()
        End If
        _UnselectAndClearOldSelected2Course()
        llVertPosition = Me.pnlMain.VerticalScroll.Value
    End Sub

    ''' <summary>
    ''' Un-highlights and forgets the selected slot and every selected cell. Block and unblock
    ''' selections are left to their own paths.
    ''' </summary>
    Private Sub _UnselectAndClearOldSelected2Course()
        If Not _GlobalGolfVariable.R_SelectedSlotFlight Is Nothing Then
            _GlobalGolfVariable.R_SelectedSlotFlight.R_UnSelectSlot()
            _GlobalGolfVariable.R_SelectedSlotFlight = Nothing
        End If

        If _GlobalGolfVariable.R_SelectedCellFlights.Count > 0 Then
            For Each po2Flight As R_GolfFlight In _GlobalGolfVariable.R_SelectedCellFlights
                po2Flight.R_UnSelectCell()
            Next
            _GlobalGolfVariable.R_SelectedCellFlights.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The row's flight button needs no menu. The flight's data goes straight to
    ''' R_ReservationButtonClick with 18 holes, then selections are cleared and the scroll position
    ''' restored.
    ''' </summary>
    Private Sub _OnFlightButton(ByVal poFlightInfo As C_FlightInfo)
        Dim llVertPosition As Integer

        'Scroll Fixed
        llVertPosition = Me.pnlMain.VerticalScroll.Value
        Dim loCellParam As New R_CellParameter
        With loCellParam

            .Course = poFlightInfo.Course
            .CourseName = poFlightInfo.CourseName
            .CourseDate = poFlightInfo.CourseDate
            .SlotCount = poFlightInfo.SlotCount
            .TeeTime = poFlightInfo.TeeTime
            .TimeZone = poFlightInfo.TimeZone
            .IsDayOff = poFlightInfo.IsDayOff
            .IsMaintenance = poFlightInfo.IsMaintenance
            .IsCaptainTime = poFlightInfo.IsCaptainTime
            .SelectedEmptyCellCount = poFlightInfo.SelectedEmptyCellCount


            'This part  is temporary, based on meeting tanggal 6 sep 2010
            .NumberOfHoles = eNumberOfHoles.Holes_18
        End With

        RaiseEvent R_ReservationButtonClick(loCellParam)
        _UnselectAndClearOldSelected2Course()

        'Scroll Fixed
        R_ScrollPosition = llVertPosition

    End Sub

    ''' <summary>
    ''' Copies the row's caddy and player counts into the public parameter and raises
    ''' R_CaddyAssignmentButtonClick. It then clears selections and restores the scroll position.
    ''' </summary>
    Private Sub _OnCaddyAssignment(ByVal poCaddyAssignmentInfo As R_GolfFlight.C_CaddyAssigmentInfo)
        Dim llVertPosition As Integer
        Dim lrCaddyAssignParam As R_CaddyAssignmentParameter

        'Scroll Fixed
        llVertPosition = Me.pnlMain.VerticalScroll.Value

        With lrCaddyAssignParam
            .Course = poCaddyAssignmentInfo.Course
            .CourseName = poCaddyAssignmentInfo.CourseName
            .CourseDate = poCaddyAssignmentInfo.CourseDate
            .TeeTime = poCaddyAssignmentInfo.TeeTime
            .IsDayOff = poCaddyAssignmentInfo.IsDayOff
            .IsCaptainTime = poCaddyAssignmentInfo.IsCaptainTime

            .CaddyId = poCaddyAssignmentInfo.CaddyId
            .CaddyName = poCaddyAssignmentInfo.CaddyName
            .NumberOfCaddy = poCaddyAssignmentInfo.NumberOfCaddy
            .NumberOfCart = poCaddyAssignmentInfo.NumberOfCart
            .NumberOfPlayer = poCaddyAssignmentInfo.NumberOfPlayer
            .NumberOfPlayerCI = poCaddyAssignmentInfo.NumberOfPlayerCI
            .NumberOfPlayerCO = poCaddyAssignmentInfo.NumberOfPlayerCO
            .NumberOfRequestCaddy = poCaddyAssignmentInfo.NumberOfRequestCaddy
            .NumberOfRequestCart = poCaddyAssignmentInfo.NumberOfRequestCart
        End With

        RaiseEvent R_CaddyAssignmentButtonClick(lrCaddyAssignParam)
        _UnselectAndClearOldSelected2Course()

        'Scroll Fixed
        R_ScrollPosition = llVertPosition

    End Sub


    ''' <summary>
    ''' Slot under the last right click, kept for the slot menu items that _MenuClick handles
    ''' afterwards.
    ''' </summary>
    Private _SlotParameter As R_SlotParameter
    ''' <summary>
    ''' Stores the slot, then either hands it straight to R_SlotRightClick (overwrite on and not
    ''' caddy assignment) or opens the slot menu.
    ''' </summary>
    Private Sub _OnSlotInfo(ByVal poSlotInfo As R_GolfSlot.C_SlotInfo)
        Dim llVertPosition As Integer

        'Scroll Fixed
        llVertPosition = Me.pnlMain.VerticalScroll.Value

        With _SlotParameter
            .Course = poSlotInfo.Course
            .CourseName = poSlotInfo.CourseName
            .CourseDate = poSlotInfo.CourseDate
            .HoleSequence = poSlotInfo.HoleSequence
            .NumberOfHoles = poSlotInfo.NumberOfHoles
            .ReservationName = poSlotInfo.ReservationName
            .ReservationNumber = poSlotInfo.ReservationNumber
            .ReservationStatus = poSlotInfo.ReservationStatus
            .ReservationType = poSlotInfo.ReservationType
            .TeeTime = poSlotInfo.TeeTime
            .IsDayOff = poSlotInfo.IsDayOff
            .IsMaintenance = poSlotInfo.IsMaintenance
            .IsCaptainTime = poSlotInfo.IsCaptainTime
            .PlayerStatus = poSlotInfo.PlayerStatus
            .PlayerSequence = poSlotInfo.PlayerSequence
        End With

        If _IsRightClickOverwrite = True And Me.R_IsCaddyAssignment = False Then
            RaiseEvent R_SlotRightClick(_SlotParameter)
            'Scroll Fixed
            R_ScrollPosition = llVertPosition
            Exit Sub
        End If
        _InvisibleMenuItem()

        ' Caddy mode offers Show Player for regular reservations plus Print, and fills
        ' _PrintParameter. Normal mode offers Show Reservation, Show and Move Player for regular
        ' reservations, Move Flight when IsSameReservation is set, and Refresh.
        If Me.R_IsCaddyAssignment Then
            'MENU ID : SHOW PLAYER
            If poSlotInfo.ReservationType = eReservationType.Regular Then
                _mnuSlotShowPlayer.Visible = True
            End If

            _mnuPrint.Visible = True

            With _PrintParameter
                .Course = poSlotInfo.Course
                .CourseName = poSlotInfo.CourseName
                .CourseDate = poSlotInfo.CourseDate
                .TeeTime = poSlotInfo.TeeTime
                .IsDayOff = poSlotInfo.IsDayOff
                .IsMaintenance = poSlotInfo.IsMaintenance
                .IsCaptainTime = poSlotInfo.IsCaptainTime
            End With
        Else
            'SHOW RESERVATION
            _mnuSlotShowReservation.Visible = True

            'SHOW PLAYER
            'MOVE PLAYER
            If poSlotInfo.ReservationType = eReservationType.Regular Then
                _mnuSlotShowPlayer.Visible = True
                _mnuSlotMovePlayer.Visible = True
            End If
            'MOVE FLIGHT
            If poSlotInfo.IsSameReservation Then
                _mnuSlotMoveFlight.Visible = True
            End If

            _mnuRefreshAll.Visible = True
            With _RefreshParameter
                .Course = poSlotInfo.Course
                .CourseDate = poSlotInfo.CourseDate
                .TeeTime = poSlotInfo.TeeTime
            End With
        End If

        ' The screen mouse position is converted to the form's client coordinates because the menu
        ' is shown relative to the form.
        _MnuCtxMenuRoom.Show(pnlMain.FindForm, pnlMain.FindForm.PointToClient(Control.MousePosition))

    End Sub

    ''' <summary>
    ''' _PrintParameter and _RefreshParameter are overwritten by each right click that shows their
    ''' items, and read later by _MenuClick.
    ''' </summary>
    Private _PrintParameter As R_PrintParameter
    Private _RefreshParameter As R_RefreshParameter
    ''' <summary>
    ''' Flights of the last block or unblock selection; stays Nothing until _OnBlockUnBlockAction
    ''' first runs.
    ''' </summary>
    Private _BlockParameter As List(Of R_BlockingParameter)
    ''' <summary>
    ''' Handles a right click on a cell. It collects the target cells into _CellParameters, then
    ''' either raises R_CellRightClick or shows the menu items that fit the clicked flight.
    ''' </summary>
    Private Sub _OnFlightInfo(ByVal poFlightInfo As C_FlightInfo)
        Dim lcLlVertPosition As Integer
        Dim loCellParam As R_CellParameter

        'Scroll Fixed
        lcLlVertPosition = Me.pnlMain.VerticalScroll.Value

        If _CellParameters Is Nothing Then
            _CellParameters = New List(Of R_CellParameter)
        Else
            _CellParameters.Clear()
        End If

        ' A positive SelectedEmptyCellCount builds one parameter per flight in
        ' R_SelectedCellFlights; zero uses only the clicked flight.
        Dim llMultipleCellSelected As Boolean = poFlightInfo.SelectedEmptyCellCount > 0

        If Not llMultipleCellSelected Then
            With loCellParam
                .Course = poFlightInfo.Course
                .CourseName = poFlightInfo.CourseName
                .CourseDate = poFlightInfo.CourseDate
                .SlotCount = poFlightInfo.SlotCount
                .TeeTime = poFlightInfo.TeeTime
                .TimeZone = poFlightInfo.TimeZone
                .IsDayOff = poFlightInfo.IsDayOff
                .IsMaintenance = poFlightInfo.IsMaintenance
                .IsCaptainTime = poFlightInfo.IsCaptainTime
                .SelectedEmptyCellCount = poFlightInfo.SelectedEmptyCellCount
            End With
            _CellParameters.Add(loCellParam)

        Else
            ' loCellParam is a structure reused for each flight, and each Add stores a copy, so
            ' every entry keeps its own values.
            For Each po2Flight As R_GolfFlight In _GlobalGolfVariable.R_SelectedCellFlights
                With loCellParam
                    .Course = po2Flight.R_Course
                    .CourseName = po2Flight.R_CourseName
                    .CourseDate = po2Flight.R_CourseDate
                    .SlotCount = po2Flight.R_SlotCount
                    .TeeTime = po2Flight.R_TeeTime
                    .TimeZone = po2Flight.R_TimeZone
                    .IsDayOff = po2Flight.R_IsDayOff
                    .IsMaintenance = po2Flight.R_IsMaintenance
                    .IsCaptainTime = po2Flight.R_IsCaptainTime
                    .SelectedEmptyCellCount = po2Flight.R_SelectedCellCount
                End With
                _CellParameters.Add(loCellParam)
            Next
        End If

        ' Overwrite mode hands over the cells and clears the selection at once, so no menu click
        ' follows.
        If _IsRightClickOverwrite Then
            RaiseEvent R_CellRightClick(_CellParameters)
            _UnselectAndClearOldSelected2Course()

            'Scroll Fixed
            R_ScrollPosition = lcLlVertPosition

            Exit Sub
        End If

        ' A flight reporting maintenance gets no menu: the items are hidden here and the method
        ' leaves before Show is called.
        _InvisibleMenuItem()
        '' Tunggu maintenance
        If poFlightInfo.IsMaintenance Then
            Exit Sub
        End If

        If Me.R_IsCaddyAssignment Then
            _mnuPrint.Visible = True

            With _PrintParameter
                .Course = poFlightInfo.Course
                .CourseName = poFlightInfo.CourseName
                .CourseDate = poFlightInfo.CourseDate
                .TeeTime = poFlightInfo.TeeTime
                .IsDayOff = poFlightInfo.IsDayOff
                .IsMaintenance = poFlightInfo.IsMaintenance
                .IsCaptainTime = poFlightInfo.IsCaptainTime
            End With
        Else
            ' Regular 18- and 9-hole reservations and Refresh are offered whether one cell or
            ' several are selected.
            _mnuCellNewRegularReservation.Visible = True
            _mnuCellNewRegularReservation9.Visible = True
            _mnuRefreshAll.Visible = True
            'hanya enable/available jika fourball masih ada kosong
            If Not llMultipleCellSelected Then

                ' Half-day items need an empty flight (SlotCount 0) and are chosen by its time
                ' zone. An empty Afternoon flight shows both NewHalfDayAfternoon and
                ' NewHalfDayAfternoon9, while a flight holding one slot shows neither.
                If poFlightInfo.SlotCount = 0 AndAlso poFlightInfo.TimeZone = eTimeZone.Morning Then
                    _mnuCellNewHalfDayMorning.Visible = True
                End If

                If poFlightInfo.SlotCount = 0 AndAlso poFlightInfo.TimeZone = eTimeZone.Afternoon Then
                    _mnuCellNewHalfDayAfternoon.Visible = True
                End If

                If poFlightInfo.SlotCount = 0 AndAlso poFlightInfo.TimeZone = eTimeZone.Night Then
                    _mnuCellNewHalfDayNight.Visible = True
                End If

                ' Full day is offered only while no row holds any flight.
                If _TotalLifeFlight = 0 Then
                    _mnuCellNewFullDay.Visible = True
                End If

                If poFlightInfo.SlotCount = 0 AndAlso poFlightInfo.TimeZone = eTimeZone.Morning Then
                    _mnuCellNewHalfDayMorning9.Visible = True
                End If

                If poFlightInfo.SlotCount = 0 AndAlso poFlightInfo.TimeZone = eTimeZone.Afternoon Then
                    _mnuCellNewHalfDayAfternoon9.Visible = True
                End If

                If poFlightInfo.SlotCount = 0 AndAlso poFlightInfo.TimeZone = eTimeZone.Night Then
                    _mnuCellNewHalfDayNight9.Visible = True
                End If

                ' Refresh data is stored only for a single-cell click.
                With _RefreshParameter
                    .Course = poFlightInfo.Course
                    .CourseDate = poFlightInfo.CourseDate
                    .TeeTime = poFlightInfo.TeeTime
                End With
            End If
        End If

        _MnuCtxMenuRoom.Show(pnlMain.FindForm, pnlMain.FindForm.PointToClient(Control.MousePosition))

    End Sub

    ''' <summary>
    ''' R_SwapSlot, R_SwapFlight, R_SwapFromInfo and R_SwapToInfo are the public payload of
    ''' R_SwapAction; _OnSwapAction fills them from the row's C_SwapFromInfo and C_SwapToInfo.
    ''' </summary>
    Public Structure R_SwapSlot
        Dim ReservationName As String
        Dim ReservationNumber As String
        Dim ReservationType As eReservationType
        Dim NumberOfHoles As eNumberOfHoles
        Dim ReservationStatus As eReservationStatus
        Dim HoleSequence As Integer
        Dim PlayerSequence As Integer
        Dim PlayerStatus As ePlayerStatus
    End Structure

    Public Structure R_SwapFlight
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim TimeZone As eTimeZone
        Dim IsDayOff As Boolean
        Dim IsMaintenance As Boolean
        Dim IsCaptainTime As Boolean
        Dim SlotCount As Integer
    End Structure

    Public Structure R_SwapFromInfo
        Dim FromFlight As R_SwapFlight
        Dim FromSlots As List(Of R_SwapSlot)
    End Structure

    Public Structure R_SwapToInfo
        Dim ToFlight As R_SwapFlight
        Dim ToSlots As List(Of R_SwapSlot)
    End Structure
    ''' <summary>
    ''' Raised only by R_RefreshAll, and only when nothing is selected and no menu is open.
    ''' </summary>
    Public Event R_Refresh()
    ''' <summary>
    ''' Converts the row's swap info into R_SwapFromInfo and R_SwapToInfo, raises R_SwapAction, and
    ''' clears selections only when no handler cancelled.
    ''' </summary>
    Private Sub _OnSwapAction(ByVal poSwapFromInfo As C_SwapFromInfo, ByVal poSwapToInfo As C_SwapToInfo, _
                              ByRef plCancel As Boolean)
        Dim loFromInfo As R_SwapFromInfo
        Dim loToInfo As R_SwapToInfo
        Dim loSwapSlot As R_SwapSlot
        Dim lnVertPosition As Integer

        'Scroll Fixed
        lnVertPosition = Me.pnlMain.VerticalScroll.Value

        With loFromInfo
            With .FromFlight
                .Course = poSwapFromInfo.FromFlight.Course
                .CourseName = poSwapFromInfo.FromFlight.CourseName
                .CourseDate = poSwapFromInfo.FromFlight.CourseDate
                .TeeTime = poSwapFromInfo.FromFlight.TeeTime
                .IsDayOff = poSwapFromInfo.FromFlight.IsDayOff
                .IsMaintenance = poSwapFromInfo.FromFlight.IsMaintenance
                .IsCaptainTime = poSwapFromInfo.FromFlight.IsCaptainTime
                .TimeZone = poSwapFromInfo.FromFlight.TimeZone
                .SlotCount = poSwapFromInfo.FromFlight.SlotCount
            End With

            .FromSlots = New List(Of R_SwapSlot)

            ' loSwapSlot is a structure reused for each slot, and each Add stores a copy, so the
            ' lists hold distinct entries.
            For Each loInfoSlot As C_SlotInfo In poSwapFromInfo.FromSlots
                With loSwapSlot
                    .HoleSequence = loInfoSlot.HoleSequence
                    .NumberOfHoles = loInfoSlot.NumberOfHoles
                    .ReservationName = loInfoSlot.ReservationName
                    .ReservationNumber = loInfoSlot.ReservationNumber
                    .ReservationStatus = loInfoSlot.ReservationStatus
                    .ReservationType = loInfoSlot.ReservationType
                    .PlayerStatus = loInfoSlot.PlayerStatus
                    .PlayerSequence = loInfoSlot.PlayerSequence
                End With
                .FromSlots.Add(loSwapSlot)
            Next
        End With

        With loToInfo
            With .ToFlight
                .Course = poSwapToInfo.ToFlight.Course
                .CourseName = poSwapToInfo.ToFlight.CourseName
                .CourseDate = poSwapToInfo.ToFlight.CourseDate
                .TeeTime = poSwapToInfo.ToFlight.TeeTime
                .IsDayOff = poSwapToInfo.ToFlight.IsDayOff
                .IsMaintenance = poSwapToInfo.ToFlight.IsMaintenance
                .IsCaptainTime = poSwapToInfo.ToFlight.IsCaptainTime
                .TimeZone = poSwapToInfo.ToFlight.TimeZone
                .SlotCount = poSwapToInfo.ToFlight.SlotCount
            End With

            .ToSlots = New List(Of R_SwapSlot)

            For Each loInfoSlot As C_SlotInfo In poSwapToInfo.ToSlots
                With loSwapSlot
                    .HoleSequence = loInfoSlot.HoleSequence
                    .NumberOfHoles = loInfoSlot.NumberOfHoles
                    .ReservationName = loInfoSlot.ReservationName
                    .ReservationNumber = loInfoSlot.ReservationNumber
                    .ReservationStatus = loInfoSlot.ReservationStatus
                    .ReservationType = loInfoSlot.ReservationType
                    .PlayerStatus = loInfoSlot.PlayerStatus
                    .PlayerSequence = loInfoSlot.PlayerSequence
                End With
                .ToSlots.Add(loSwapSlot)
            Next
        End With

        ' plCancel is the row's own ByRef flag, so a handler setting it True reaches the row that
        ' started the swap.
        RaiseEvent R_SwapAction(loFromInfo, loToInfo, plCancel)

        If Not plCancel Then
            _UnselectAndClearOldSelected2Course()
        End If

        'Scroll Fixed
        R_ScrollPosition = lnVertPosition
    End Sub

    ''' <summary>
    ''' Does the same conversion for drag and drop, except that the drop target carries only its
    ''' flight and no slots.
    ''' </summary>
    Private Sub _OnDragDropAction(ByVal poDragFromInfo As C_DragFromInfo, ByVal poDropToInfo As C_DropToInfo, _
                                  ByRef plCancel As Boolean)
        Dim loDragFromInfo As R_DragFromInfo
        Dim loDropToInfo As R_DropToInfo
        Dim loDragDropSlot As R_DragDropSlot
        Dim lnVertPosition As Integer

        'Scroll Fixed
        lnVertPosition = Me.pnlMain.VerticalScroll.Value

        With loDragFromInfo
            With .FromFlight
                .Course = poDragFromInfo.FromFlight.Course
                .CourseName = poDragFromInfo.FromFlight.CourseName
                .CourseDate = poDragFromInfo.FromFlight.CourseDate
                .TeeTime = poDragFromInfo.FromFlight.TeeTime
                .IsDayOff = poDragFromInfo.FromFlight.IsDayOff
                .IsMaintenance = poDragFromInfo.FromFlight.IsMaintenance
                .IsCaptainTime = poDragFromInfo.FromFlight.IsCaptainTime
                .TimeZone = poDragFromInfo.FromFlight.TimeZone
                .SlotCount = poDragFromInfo.FromFlight.SlotCount
            End With

            .FromSlots = New List(Of R_DragDropSlot)

            For Each loInfoSlot As C_SlotInfo In poDragFromInfo.FromSlots
                With loDragDropSlot
                    .HoleSequence = loInfoSlot.HoleSequence
                    .NumberOfHoles = loInfoSlot.NumberOfHoles
                    .ReservationName = loInfoSlot.ReservationName
                    .ReservationNumber = loInfoSlot.ReservationNumber
                    .ReservationStatus = loInfoSlot.ReservationStatus
                    .ReservationType = loInfoSlot.ReservationType
                    .PlayerStatus = loInfoSlot.PlayerStatus
                    .PlayerSequence = loInfoSlot.PlayerSequence
                End With
                .FromSlots.Add(loDragDropSlot)
            Next
        End With

        With loDropToInfo
            With .ToFlight
                .Course = poDropToInfo.ToFlight.Course
                .CourseName = poDropToInfo.ToFlight.CourseName
                .CourseDate = poDropToInfo.ToFlight.CourseDate
                .TeeTime = poDropToInfo.ToFlight.TeeTime
                .IsDayOff = poDropToInfo.ToFlight.IsDayOff
                .IsMaintenance = poDropToInfo.ToFlight.IsMaintenance
                .IsCaptainTime = poDropToInfo.ToFlight.IsCaptainTime
                .TimeZone = poDropToInfo.ToFlight.TimeZone
                .SlotCount = poDropToInfo.ToFlight.SlotCount
            End With
        End With

        RaiseEvent R_DragDropAction(loDragFromInfo, loDropToInfo, plCancel)

        If Not plCancel Then
            _UnselectAndClearOldSelected2Course()
        End If

        'Scroll Fixed
        R_ScrollPosition = lnVertPosition
    End Sub
    ''' <summary>
    ''' Handles a block or unblock selection from a row. It builds one R_BlockingParameter per
    ''' flight, then opens a menu offering Blocking (with agent sub-items) or UnBlocking.
    ''' </summary>
    Private Sub _OnBlockUnBlockAction(ByVal plIsBlock As Boolean, ByVal poFlights As List(Of R_GolfFlight))
        Dim loBlokingParam As R_BlockingParameter
        Dim loCellPrameter As R_CellParameter
        If _BlockParameter Is Nothing Then
            _BlockParameter = New List(Of R_BlockingParameter)
        Else
            _BlockParameter.Clear()
        End If
        For Each lcFlight As R_GolfFlight In poFlights
            loBlokingParam = New R_BlockingParameter
            loBlokingParam.IsBlockAction = plIsBlock
            ' Unblock keeps each flight's current agent; block leaves AgentId empty until
            ' _AgentClick fills it from the chosen agent.
            If Not plIsBlock Then
                loBlokingParam.AgentId = lcFlight.R_AgentId
            End If
            loBlokingParam.CourseDate = lcFlight.R_CourseDate
            loBlokingParam.Course = lcFlight.R_Course
            loBlokingParam.CourseName = lcFlight.R_CourseName
            loBlokingParam.TeeTime = lcFlight.R_TeeTime
            loBlokingParam.TimeZone = lcFlight.R_TimeZone
            loBlokingParam.SlotCount = lcFlight.R_SlotCount
            _BlockParameter.Add(loBlokingParam)
        Next

        ' A block selection also becomes the cell list, so the reservation or walk-in items shown
        ' beside Blocking act on the same flights.
        If plIsBlock Then
            If _CellParameters Is Nothing Then
                _CellParameters = New List(Of R_CellParameter)
            Else
                _CellParameters.Clear()
            End If

            For Each lcFlight As R_GolfFlight In poFlights
                loCellPrameter.Course = lcFlight.R_Course
                loCellPrameter.CourseName = lcFlight.R_CourseName
                loCellPrameter.CourseDate = lcFlight.R_CourseDate
                loCellPrameter.SlotCount = lcFlight.R_SlotCount
                loCellPrameter.TeeTime = lcFlight.R_TeeTime
                loCellPrameter.TimeZone = lcFlight.R_TimeZone
                loCellPrameter.IsDayOff = lcFlight.R_IsDayOff
                loCellPrameter.IsMaintenance = lcFlight.R_IsMaintenance
                loCellPrameter.IsCaptainTime = lcFlight.R_IsCaptainTime
                ' Every flight in a block selection reports a fixed SelectedEmptyCellCount of 4.
                loCellPrameter.SelectedEmptyCellCount = 4
                _CellParameters.Add(loCellPrameter)
            Next
        End If


        _InvisibleMenuItem()
        ' Overwrite mode offers walk-in items beside Blocking; otherwise regular 18- and 9-hole
        ' reservations are offered.
        If plIsBlock Then
            _mnuBlocking.Visible = True
            If _IsRightClickOverwrite Then
                _mnuWalkInGuest.Visible = True
                _mnuWalkInGuest9.Visible = True
            Else
                _mnuCellNewRegularReservation.Visible = True
                _mnuCellNewRegularReservation9.Visible = True
            End If
        Else
            _mnuUnBlocking.Visible = True
        End If
        _MnuCtxMenuRoom.Show(pnlMain.FindForm, pnlMain.FindForm.PointToClient(Control.MousePosition))
    End Sub

    ''' <summary>
    ''' Direction for tmrScroll: True while the drag is over pnlUp, False over pnlDown.
    ''' </summary>
    Private _IsUpScroll As Boolean = False
    ''' <summary>
    ''' Moves the view one SmallChange per tick. In Normal mode (54) at Value 540, an up tick sets
    ''' 486 and a down tick sets 594. Exceptions from the assignment are swallowed.
    ''' </summary>
    Private Sub tmrScroll_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrScroll.Tick
        Try
            If _IsUpScroll Then
                pnlMain.AutoScrollPosition = New Point(0, pnlMain.VerticalScroll.Value - pnlMain.VerticalScroll.SmallChange)

            Else
                pnlMain.AutoScrollPosition = New Point(0, pnlMain.VerticalScroll.Value + pnlMain.VerticalScroll.SmallChange)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dragging over the top strip starts upward auto-scroll, and leaving either strip stops the
    ''' timer.
    ''' </summary>
    Private Sub pnlUp_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlUp.DragOver
        _IsUpScroll = True
        tmrScroll.Enabled = True
        tmrScroll.Start()
    End Sub

    Private Sub pnlDown_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlDown.DragOver
        _IsUpScroll = False
        tmrScroll.Enabled = True
        tmrScroll.Start()

    End Sub

    Private Sub pnlDown_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlDown.DragLeave
        tmrScroll.Enabled = False
        tmrScroll.Stop()
    End Sub

    Private Sub pnlUp_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlUp.DragLeave
        tmrScroll.Enabled = False
        tmrScroll.Stop()
    End Sub


    ''' <summary>
    ''' Raises R_Refresh only when no context menu is open (llIdle), the form is enabled, and no
    ''' block, unblock, cell or slot selection is pending, so an open menu or pending selection is
    ''' left intact.
    ''' </summary>
    Public Sub R_RefreshAll()
        Dim llVertPosition As Integer

        'Scroll Fixed
        llVertPosition = Me.pnlMain.VerticalScroll.Value

        If llIdle AndAlso Me.FindForm.Enabled AndAlso _
         _GlobalGolfVariable.R_BlockSelectedGolfFlights.Count <= 0 AndAlso _
        _GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Count <= 0 AndAlso _
        _GlobalGolfVariable.R_SelectedCellFlights.Count <= 0 AndAlso _
        IsNothing(_GlobalGolfVariable.R_SelectedSlotFlight) Then
            RaiseEvent R_Refresh()
            'Scroll Fixed
            R_ScrollPosition = llVertPosition
        End If

    End Sub


#Region "ContextCmenu Eventhandler"
    ''' <summary>
    ''' False while the context menu is open; set by the Popup and Collapse handlers below and
    ''' checked by R_RefreshAll.
    ''' </summary>
    Private llIdle As Boolean = True
    Private Sub _MnuCtxMenuRoom_Collapse(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MnuCtxMenuRoom.Collapse
        llIdle = True
        Me.FindForm.ContextMenu = Nothing


    End Sub

    ''' <summary>
    ''' While the menu is open it is also the form's ContextMenu; Collapse removes it again.
    ''' </summary>
    Private Sub _MnuCtxMenuRoom_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MnuCtxMenuRoom.Popup
        llIdle = False
        Me.FindForm.ContextMenu = _MnuCtxMenuRoom
    End Sub

#End Region
#Region "new classs parameter"
    ''param untuk slot
    Public Enum eMenuId
        ''' <summary>
        ''' Stored in each menu item's Tag and switched on by _MenuClick; names ending in 9 are the
        ''' 9-hole variants of the items above them.
        ''' </summary>
        ShowReservation
        ShowPlayer
        MoveFlight
        MovePlayer

        NewRegularReservation
        NewHalfDayMorning
        NewHalfDayAfternoon
        NewHalfDayNight
        NewFullDay

        NewRegularReservation9
        NewHalfDayMorning9
        NewHalfDayAfternoon9
        NewHalfDayNight9

        NewFreeBlock
        RefreshAll
        Blocking
        UnBlocking

        WalkInGuest
        WalkInGuest9

        Print
    End Enum
    ''' <summary>
    ''' Filled by _OnSlotInfo and sent with every slot menu event and R_SlotRightClick.
    ''' </summary>
    Public Structure R_SlotParameter
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim IsDayOff As Boolean
        Dim IsMaintenance As Boolean
        Dim IsCaptainTime As Boolean


        Dim ReservationName As String
        Dim ReservationNumber As String
        Dim ReservationType As eReservationType
        Dim NumberOfHoles As eNumberOfHoles
        Dim ReservationStatus As eReservationStatus
        Dim HoleSequence As Integer
        Dim PlayerSequence As Integer
        Dim PlayerStatus As ePlayerStatus
    End Structure

    ''''''''' drag dan drop
    Public Structure R_DragDropSlot
        Dim ReservationName As String
        Dim ReservationNumber As String
        Dim ReservationType As eReservationType
        Dim NumberOfHoles As eNumberOfHoles
        Dim ReservationStatus As eReservationStatus
        Dim HoleSequence As Integer
        Dim PlayerSequence As Integer
        Dim PlayerStatus As ePlayerStatus
    End Structure
    Public Structure R_DragDropFlight
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim TimeZone As eTimeZone
        Dim IsDayOff As Boolean
        Dim IsMaintenance As Boolean
        Dim IsCaptainTime As Boolean
        Dim SlotCount As Integer
    End Structure
    ''' <summary>
    ''' Payload of R_DragDropAction: the source flight plus its dragged slots.
    ''' </summary>
    Public Structure R_DragFromInfo
        Dim FromFlight As R_DragDropFlight
        Dim FromSlots As List(Of R_DragDropSlot)
    End Structure
    ''' <summary>
    ''' Carries only the target flight, with no slots.
    ''' </summary>
    Public Structure R_DropToInfo
        Dim ToFlight As R_DragDropFlight
    End Structure


    ''' <summary>
    ''' One entry per selected flight. IsBlockAction separates block from unblock, and AgentId holds
    ''' the chosen agent for a block or the flight's current agent for an unblock.
    ''' </summary>
    Public Structure R_BlockingParameter
        Dim IsBlockAction As Boolean
        Dim AgentId As String
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim TimeZone As eTimeZone
        Dim SlotCount As Integer
    End Structure

    ''' <summary>
    ''' Sent in lists by the reservation menu events and R_CellRightClick. NumberOfHoles is set per
    ''' menu item, and SelectedEmptyCellCount comes from the row, or is 4 for block selections.
    ''' </summary>
    Public Structure R_CellParameter
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim IsDayOff As Boolean
        Dim IsMaintenance As Boolean
        Dim IsCaptainTime As Boolean
        Dim TimeZone As eTimeZone
        Dim NumberOfHoles As eNumberOfHoles
        Dim SlotCount As Integer
        Dim SelectedEmptyCellCount As Integer
    End Structure

    ''' <summary>
    ''' Filled in caddy-assignment mode by the slot and cell right-click handlers and sent by
    ''' R_PrintMenuClick.
    ''' </summary>
    Public Structure R_PrintParameter
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim IsDayOff As Boolean
        Dim IsMaintenance As Boolean
        Dim IsCaptainTime As Boolean
    End Structure
    Public Structure R_RefreshParameter
        Dim CourseDate As String
        Dim Course As Integer
        Dim TeeTime As String
    End Structure

    ''''''''' CADDY ASSIGNMENT
    Public Structure R_CaddyAssignmentParameter
        ''' <summary>
        ''' Built by _OnCaddyAssignment from the row's caddy information.
        ''' </summary>
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim IsDayOff As Boolean
        Dim IsCaptainTime As Boolean
        Dim CaddyId As String
        Dim CaddyName As String
        'flight
        Dim NumberOfPlayer As Integer
        Dim NumberOfRequestCaddy As Integer
        Dim NumberOfRequestCart As Integer
        Dim NumberOfPlayerCI As Integer
        Dim NumberOfPlayerCO As Integer
        Dim NumberOfCaddy As Integer
        Dim NumberOfCart As Integer
    End Structure
#End Region

End Class
