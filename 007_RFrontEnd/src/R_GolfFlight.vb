' A flight control that hosts up to four R_GolfSlot controls in fixed panels numbered 1 to 4 and
' holds the flight's course, date, tee time and status flags. Mouse clicks, the action button and
' drag-and-drop are turned into events carrying value snapshots; the reservations themselves are
' not changed here. Selection is coordinated with other flights through shared lists and a single
' slot-flight reference on the parent R_GolfReservation's global variables, so picking slots,
' cells or whole flights in one control clears the conflicting kind in the others. Most setters
' call _DisplayIt, which recomputes the button, drag handle and flight-select panel from the
' current counts and slots. A drag starts at pnlDragDrop, is checked against the target's free
' places in DragEnter, and ends in DragDrop as either a swap, with an optional chooser dialog, or
' a plain move.
Option Compare Text

#Region " Imports "

#End Region

Partial Public Class R_GolfFlight

#Region " Structure "
    ''' <summary>
    ''' Value snapshot of a flight's context, handed out by R_FlightInfo, R_FlightButton and the
    ''' drag and swap events. SelectedEmptyCellCount is filled only by the right-click and button
    ''' paths and stays 0 in drag and swap snapshots.
    ''' </summary>
    Friend Structure C_FlightInfo
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim IsDayOff As Boolean
        Dim IsMaintenance As Boolean
        Dim IsCaptainTime As Boolean
        Dim TimeZone As R_GolfFlight.eTimeZone
        Dim SlotCount As Integer
        Dim SelectedEmptyCellCount As Integer
    End Structure
    ''' <summary>
    ''' Snapshot raised by btnAction in caddy-assignment mode. It copies the flight context and
    ''' every caddy, cart and player count this control holds at the moment of the click.
    ''' </summary>
    Friend Structure C_CaddyAssigmentInfo
        Dim CourseDate As String
        Dim Course As Integer
        Dim CourseName As String
        Dim TeeTime As String
        Dim IsDayOff As Boolean
        Dim IsCaptainTime As Boolean
        Dim CaddyId As String
        Dim CaddyName As String
        Dim NumberOfPlayer As Integer
        Dim NumberOfRequestCaddy As Integer
        Dim NumberOfRequestCart As Integer
        Dim NumberOfPlayerCI As Integer
        Dim NumberOfPlayerCO As Integer
        Dim NumberOfCaddy As Integer
        Dim NumberOfCart As Integer
    End Structure
    ''' <summary>
    ''' Source side of a plain move: the dragged flight plus the infos of the slots being moved,
    ''' which in the move path are the source's selected slots.
    ''' </summary>
    Friend Structure C_DragFromInfo
        Dim FromFlight As C_FlightInfo
        Dim FromSlots As List(Of R_GolfSlot.C_SlotInfo)
    End Structure

    ''' <summary>
    ''' Target side of a plain move. Only the flight context is sent because none of the target's
    ''' own slots move.
    ''' </summary>
    Friend Structure C_DropToInfo
        Dim ToFlight As C_FlightInfo
    End Structure
    ''' <summary>
    ''' Source side of a swap: all occupied slots of the dragged flight when none were selected,
    ''' otherwise only its selected slots.
    ''' </summary>
    Friend Structure C_SwapFromInfo
        Dim FromFlight As C_FlightInfo
        Dim FromSlots As List(Of R_GolfSlot.C_SlotInfo)
    End Structure

    ''' <summary>
    ''' Target side of a swap. ToSlots never holds checked-out slots of this flight, and after the
    ''' chooser dialog it holds only the players picked there.
    ''' </summary>
    Friend Structure C_SwapToInfo
        Dim ToFlight As C_FlightInfo
        Dim ToSlots As List(Of R_GolfSlot.C_SlotInfo)
    End Structure
#End Region

#Region " Enum "

    ''' <summary>
    ''' None marks a flight without a time zone. _DisplayIt hides its action button, and DragEnter
    ''' refuses it as a drag source.
    ''' </summary>
    Enum eTimeZone
        None = 0
        Morning = 1
        Afternoon = 2
        Night = 3
    End Enum

    ''' <summary>
    ''' Slot means the R_GolfSlot hosted in a panel, and Cell means the R_SelectedPanel itself, so a
    ''' Cell can be selected even when its panel is empty.
    ''' </summary>
    Friend Enum eSelectionType
        Slot = 0
        Cell = 1

    End Enum

#End Region

#Region " Event "
    ''' <summary>
    ''' Raised from _OnSlotInfo after a hosted slot reports its info, with this flight's context and
    ''' the same-reservation flag added.
    ''' </summary>
    Friend Event R_SlotInfo(ByVal poSlotInfo As R_GolfSlot.C_SlotInfo)
    Friend Event R_FlightInfo(ByVal poFlightInfo As R_GolfFlight.C_FlightInfo)
    Friend Event R_FlightButton(ByVal poFlightInfo As R_GolfFlight.C_FlightInfo)
    Friend Event R_CaddyAssignment(ByVal poCaddyAssignmentInfo As R_GolfFlight.C_CaddyAssigmentInfo)
    ''' <summary>
    ''' Handlers set plCancel to True to refuse the operation. The drop handler exits right after
    ''' the raise when it is set.
    ''' </summary>
    Friend Event R_DragDropAction(ByVal poDragFromInfo As R_GolfFlight.C_DragFromInfo, ByVal poDropToInfo As R_GolfFlight.C_DropToInfo, ByRef plCancel As Boolean)
    Friend Event R_SwapAction(ByVal poSwapFromInfo As R_GolfFlight.C_SwapFromInfo, ByVal poSwapToInfo As R_GolfFlight.C_SwapToInfo, ByRef plCancel As Boolean)
    ''' <summary>
    ''' Passes the shared selection list itself rather than a new list, so a handler that edits it
    ''' edits the global selection.
    ''' </summary>
    Friend Event R_BlockUnBlockAction(ByVal plIsBlock As Boolean, ByVal poFlights As List(Of R_GolfFlight))
#End Region

#Region " Property "
    ''' <summary>
    ''' Cached parent reservation control. The public constructor sets it directly, and
    ''' ParentGolfReserv looks it up lazily when it is still Nothing.
    ''' </summary>
    Private _GR As R_GolfReservation
    Private ReadOnly Property ParentGolfReserv As R_GolfReservation

        Get
            If _GR Is Nothing Then
                _GetGolfResvParent(Me)
            End If
            Return _GR
        End Get
    End Property

    ''' <summary>
    ''' Walks up the Parent chain recursively until it reaches a control whose exact runtime type is
    ''' R_GolfReservation; a subclass would not match. The control must sit inside one, otherwise
    ''' the walk reaches a Nothing parent and the GetType call throws.
    ''' </summary>
    Private Sub _GetGolfResvParent(ByVal poControl As Control)
        If poControl.GetType.Equals(GetType(R_GolfReservation)) Then
            _GR = CType(poControl, R_GolfReservation)
        Else
            _GetGolfResvParent(poControl.Parent)
        End If
    End Sub
#End Region

#Region " Field "
    Private _CourseDate As String
    Private _Course As Integer
    Private _CourseName As String
    Private _TeeTime As String
    Private _TimeZone As R_GolfFlight.eTimeZone
    Private _IsCaptainTime As Boolean
    Private _IsDayOff As Boolean
    Private _IsMaintenance As Boolean
    ''' <summary>
    ''' _IsBlock and _AgentId together decide the block colouring in _DisplayBlockAgent and which
    ''' shared block list this flight joins when it is selected.
    ''' </summary>
    Private _IsBlock As Boolean
    Private _AgentId As String
    Private _IsRightClickOverwrite As Boolean
    Private _IsCaddyAssignment As Boolean

    ''' <summary>
    ''' Start as empty strings, so the caddy snapshot carries empty text rather than Nothing until
    ''' they are set.
    ''' </summary>
    Private _CaddyId As String = ""
    Private _CaddyName As String = ""

    Private _NumberOfPlayer As Integer
    Private _NumberOfRequestCaddy As Integer
    Private _NumberOfRequestCart As Integer
    Private _NumberOfPlayerCI As Integer
    Private _NumberOfPlayerCO As Integer
    Private _NumberOfCaddy As Integer
    Private _NumberOfCart As Integer

    'for swap
    Private _IsValidDragData As Boolean
    ''' <summary>
    ''' _IsSwapping and _IsSwapWoSelected are set in DragEnter and read in DragDrop, so they
    ''' describe only the drag currently over this control. _IsValidDragData is cleared on MouseDown
    ''' and DragLeave.
    ''' </summary>
    Private _IsSwapping As Boolean
    Private _IsSwapWoSelected As Boolean
    Private _IsCheckSwapWarning As Boolean
    Friend _IsSwapWarning As Boolean
    Friend _ToolTip As ToolTip

    'Field captain color
    Dim _ColorCaptain As Color = Color.FromArgb(128, 128, 128)
    ''' <summary>
    ''' The captain colours are applied only when the R_IsCaptainTime, R_IsBlock or R_AgentId
    ''' setters run. Changing them afterwards shows nothing until one of those setters runs again.
    ''' </summary>
    Dim _FontColorCaptain As Color = Color.FromArgb(194, 181, 0)
#End Region

#Region " Caddy Assignment Property "
    ''' <summary>
    ''' Every caddy and count setter in this region calls _DisplayIt, so assigning several of them
    ''' runs the full refresh once per assignment. The counts feed the button and drag-handle rules
    ''' there.
    ''' </summary>
    Public Property CaddyId As String
        Get
            Return _CaddyId
        End Get
        Set(value As String)
            _CaddyId = value
            _DisplayIt()
        End Set
    End Property

    Public Property CaddyName As String
        Get
            Return _CaddyName
        End Get
        Set(value As String)
            _CaddyName = value
            _DisplayIt()
        End Set
    End Property

    Public Property NumberOfPlayer As Integer
        Get
            Return _NumberOfPlayer
        End Get
        Set(value As Integer)
            _NumberOfPlayer = value
            _DisplayIt()
        End Set
    End Property
    Public Property NumberOfRequestCaddy As Integer
        Get
            Return _NumberOfRequestCaddy
        End Get
        Set(value As Integer)
            _NumberOfRequestCaddy = value
            _DisplayIt()
        End Set
    End Property
    Public Property NumberOfRequestCart As Integer
        Get
            Return _NumberOfRequestCart
        End Get
        Set(value As Integer)
            _NumberOfRequestCart = value
            _DisplayIt()
        End Set
    End Property
    Public Property NumberOfPlayerCI As Integer
        Get
            Return _NumberOfPlayerCI
        End Get
        Set(value As Integer)
            _NumberOfPlayerCI = value
            _DisplayIt()
        End Set
    End Property
    ''' <summary>
    ''' The checked-out count also limits drops onto this flight: DragEnter and DragDrop treat 4
    ''' minus this value as the flight's usable places.
    ''' </summary>
    Public Property NumberOfPlayerCO As Integer
        Get
            Return _NumberOfPlayerCO
        End Get
        Set(value As Integer)
            _NumberOfPlayerCO = value
            _DisplayIt()
        End Set
    End Property
    Public Property NumberOfCaddy As Integer
        Get
            Return _NumberOfCaddy
        End Get
        Set(value As Integer)
            _NumberOfCaddy = value
            _DisplayIt()
        End Set
    End Property
    Public Property NumberOfCart As Integer
        Get
            Return _NumberOfCart
        End Get
        Set(value As Integer)
            _NumberOfCart = value
            _DisplayIt()
        End Set
    End Property

#End Region

#Region " Constructor "
    ''' <summary>
    ''' Wires all four slot panels to one shared Paint handler. The public constructor chains here
    ''' first, so the designer controls exist before they are sized.
    ''' </summary>
    Private Sub New()
        InitializeComponent()

        AddHandler PnlSlot1.Paint, AddressOf PnlSlot_Paint
        AddHandler PnlSlot2.Paint, AddressOf PnlSlot_Paint
        AddHandler PnlSlot3.Paint, AddressOf PnlSlot_Paint
        AddHandler PnlSlot4.Paint, AddressOf PnlSlot_Paint
    End Sub

    ''' <summary>
    ''' Heights follow the parent's display mode: 29 pixels in Simple mode and 70 otherwise. The
    ''' outer selection panel and the control itself are 2 pixels taller, for example 72 in the
    ''' default mode.
    ''' </summary>
    Public Sub New(ByVal poControl As R_GolfReservation)

        Me.New()

        ' Set before anything reads ParentGolfReserv. The new control has no Parent yet, so the
        ' lookup by walking the Parent chain could not work at this point.
        _GR = poControl

        _IsValidDragData = False

        _CourseDate = ""
        _Course = 0
        _CourseName = ""
        _TeeTime = ""

        _TimeZone = eTimeZone.None

        ' Assigning through the property instead of the field runs its setter, which paints the
        ' white background and enables the flight-select panel.
        Me.R_IsCaptainTime = False


        Dim lnHeight As Integer = 70

        ' Any display mode other than Simple keeps the 70-pixel default.
        Select Case _GR._GlobalGolfVariable.R_DisplayMode
            Case R_GolfReservation.eDisplayMode.Simple
                lnHeight = 29
            Case Else

        End Select

        Me.PnlSlot1.Height = lnHeight
        Me.PnlSlot2.Height = lnHeight
        Me.PnlSlot3.Height = lnHeight
        Me.PnlSlot4.Height = lnHeight
        Me.FlowLayoutPanel1.Height = lnHeight
        Me.btnAction.Height = lnHeight
        Me.pnlDragDrop.Height = lnHeight
        Me.Panel1.Height = lnHeight
        Me.PnlFlightSelect.Height = lnHeight

        Me.R_SelectedPanel1.Height = lnHeight + 2
        Me.Height = lnHeight + 2
    End Sub

#End Region

#Region " Public Property "

    'Field captain color
    <System.ComponentModel.Category("Sollania_Color_Status")> _
    Public Property R_ColorCaptain As Color
        Get
            Return _ColorCaptain
        End Get
        Set(value As Color)
            _ColorCaptain = value
        End Set
    End Property
    <System.ComponentModel.Category("Sollania_Color_Status")> _
    Public Property R_FontColorCaptain As Color
        Get
            Return _FontColorCaptain
        End Get
        Set(value As Color)
            _FontColorCaptain = value
        End Set
    End Property


    ''' <summary>
    ''' Applies colours at once. Captain time uses the captain colours and disables the
    ''' flight-select panel; otherwise the background is white, the text black and the panel
    ''' enabled. A later _DisplayIt can still override the panel state, and R_IsBlock can override
    ''' the colours.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsCaptainTime As Boolean
        Get
            Return _IsCaptainTime
        End Get
        Set(value As Boolean)
            _IsCaptainTime = value

            If Not _IsCaptainTime Then
                Me.BackColor = Color.White
                Me.ForeColor = Color.Black
                _PnlFlight_EnableDisable(True)
            Else

                Me.BackColor = _ColorCaptain
                Me.ForeColor = _FontColorCaptain
                _PnlFlight_EnableDisable(False)
            End If


        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag. It affects the flight-select panel at the next _DisplayIt, which a
    ''' slot or count change triggers.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsDayOff As Boolean
        Get
            Return _IsDayOff
        End Get
        Set(value As Boolean)
            _IsDayOff = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike R_IsDayOff, this setter refreshes at once. Maintenance also hides the action button
    ''' and makes this flight refuse drops in DragEnter.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsMaintenance As Boolean
        Get
            Return _IsMaintenance
        End Get
        Set(value As Boolean)
            _IsMaintenance = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' Course, date, name and tee time are plain stores with no refresh. They are copied into every
    ''' snapshot and event this control raises.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_CourseDate As String
        Get
            Return _CourseDate
        End Get
        Set(value As String)
            _CourseDate = value
        End Set
    End Property
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_Course As Integer
        Get
            Return _Course
        End Get
        Set(value As Integer)
            _Course = value
        End Set
    End Property

    Public Property R_CourseName As String
        Get
            Return _CourseName
        End Get
        Set(value As String)
            _CourseName = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
Public Property R_TeeTime As String
        Get
            Return _TeeTime
        End Get
        Set(value As String)
            _TeeTime = value
        End Set
    End Property

    ''' <summary>
    ''' Refreshes because a None time zone hides the action button.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_TimeZone As R_GolfFlight.eTimeZone
        Get
            Return _TimeZone
        End Get
        Set(value As R_GolfFlight.eTimeZone)
            _TimeZone = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' Counts occupied panels. R_AddSlot fills only empty panels, so through it the result runs
    ''' from 0 to 4.
    ''' </summary>
    Public ReadOnly Property R_SlotCount As Integer
        Get
            Dim lnSlot As Integer = 0

            lnSlot += PnlSlot1.Controls.Count
            lnSlot += PnlSlot2.Controls.Count
            lnSlot += PnlSlot3.Controls.Count
            lnSlot += PnlSlot4.Controls.Count

            Return lnSlot
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the outer R_SelectedPanel directly, so setting it leaves the shared block
    ''' and unblock lists untouched.
    ''' </summary>
    Public Property R_IsFlightSelected As Boolean
        Get
            Return R_SelectedPanel1.R_IsSelected
        End Get
        Set(value As Boolean)
            R_SelectedPanel1.R_IsSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Both setters repaint the colours through _DisplayBlockAgent but do not run _DisplayIt, so
    ''' the flight-select panel catches up only at the next refresh.
    ''' </summary>
    Public Property R_IsBlock As Boolean
        Get
            Return _IsBlock
        End Get
        Set(value As Boolean)
            _IsBlock = value
            _DisplayBlockAgent()
        End Set
    End Property

    Public Property R_AgentId As String
        Get
            Return _AgentId
        End Get
        Set(value As String)
            _AgentId = value
            _DisplayBlockAgent()
        End Set
    End Property

    ''' <summary>
    ''' Counts selected cells including empty ones. For example, it returns 2 when panels 3 and 4
    ''' are selected with nobody in them.
    ''' </summary>
    Public ReadOnly Property R_SelectedCellCount As Integer
        Get
            Return _GetSelectedSlotOrCellIndex(eSelectionType.Cell).Count
        End Get
    End Property

#End Region

#Region " Property Reservation Form"
    Public Property IsRightClickOverwrite As Boolean
        Get
            Return _IsRightClickOverwrite
        End Get
        Set(value As Boolean)
            _IsRightClickOverwrite = value
            _DisplayIt()
        End Set
    End Property

    ''' <summary>
    ''' Switches the action button to the caddy rules, disables whole-flight selection in
    ''' _DisplayIt, and makes btnAction raise R_CaddyAssignment instead of R_FlightButton.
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

#End Region

#Region " Public Function "
    ''' <summary>
    ''' Places the slot in the lowest-numbered empty panel, so after slot 2 of a full flight is
    ''' removed, the next added slot goes back to position 2. A Nothing slot or a full flight
    ''' returns without a refresh, because that check sits outside the Try.
    ''' </summary>
    Public Sub R_AddSlot(ByVal poSlot As R_GolfSlot)
        If poSlot Is Nothing OrElse R_SlotCount = 4 Then
            Exit Sub
        End If

        Try
            With PnlSlot1
                If .Controls.Count < 1 Then
                    Me._BindingControl(1, poSlot)
                    ' Exit Sub inside the Try still runs the Finally block, so each successful add
                    ' ends with _DisplayIt.
                    Exit Sub
                End If
            End With

            With PnlSlot2
                If .Controls.Count < 1 Then
                    Me._BindingControl(2, poSlot)
                    Exit Sub
                End If
            End With

            With PnlSlot3
                If .Controls.Count < 1 Then
                    Me._BindingControl(3, poSlot)
                    Exit Sub
                End If
            End With

            With PnlSlot4
                If .Controls.Count < 1 Then
                    Me._BindingControl(4, poSlot)
                    Exit Sub
                End If
            End With


        Catch ex As Exception
            Throw ex

        Finally
            _DisplayIt()

        End Try
    End Sub

    ''' <summary>
    ''' Removes and disposes the slots at the given 1-based positions without moving the rest, so
    ''' gaps stay where they are. Each index must be 1 to 4, and empty positions are skipped. One
    ''' refresh follows all removals.
    ''' </summary>
    Public Sub R_RemoveSlot(ByVal ParamArray pnIndexes() As Integer)
        For Each lnIndex As Integer In pnIndexes
            Me._UnBindingControl(lnIndex)
        Next

        _DisplayIt()

    End Sub

    ''' <summary>
    ''' Returns the hosted slot at a 1-based position, or Nothing when the position is empty or
    ''' outside 1 to 4.
    ''' </summary>
    Public Function R_GetSlotAt(ByVal pnIndex As Integer) As R_GolfSlot
        Dim lpnSlot As Panel
        Dim lpoSlot As R_GolfSlot

        Try
            lpoSlot = Nothing
            Select Case pnIndex
                Case 1 : lpnSlot = Me.PnlSlot1
                Case 2 : lpnSlot = Me.PnlSlot2
                Case 3 : lpnSlot = Me.PnlSlot3
                Case 4 : lpnSlot = Me.PnlSlot4
            End Select

            If lpnSlot Is Nothing Then
                ' Exit Try leaves through the Finally block and still returns Nothing.
                Exit Try

            End If

            If lpnSlot.Controls.Count > 0 Then
                lpoSlot = CType(lpnSlot.Controls.Item(0), R_GolfSlot)
            End If

        Catch ex As Exception
            Throw ex

        Finally
            lpnSlot = Nothing

        End Try


        Return lpoSlot
    End Function

    Public Sub R_UnSelectCell()
        Me._UnSelectAllSlotOrCell(eSelectionType.Cell)
    End Sub

    Public Sub R_UnSelectSlot()
        Me._UnSelectAllSlotOrCell(eSelectionType.Slot)
    End Sub

    ''' <summary>
    ''' Clears both kinds only within this flight; the shared selection lists on the parent stay as
    ''' they are.
    ''' </summary>
    Public Sub R_UnSelectAll()
        Me._UnSelectAllSlotOrCell(eSelectionType.Cell)
        Me._UnSelectAllSlotOrCell(eSelectionType.Slot)
    End Sub
#End Region

#Region " Private Function "
    ''' <summary>
    ''' Colour priority: a blocked flight with an agent id takes that agent's colour, looked up by
    ''' trimmed, case-insensitive id, or black with white text when the id is not in the list.
    ''' Otherwise the flight shows the captain colours or plain white. The slot panels are then
    ''' invalidated so their Paint handler redraws against the new colours.
    ''' </summary>
    Private Sub _DisplayBlockAgent()
        If _IsBlock AndAlso Not String.IsNullOrWhiteSpace(_AgentId) Then
            Dim VOAgent As R_AgentDTO

            VOAgent = ParentGolfReserv._GlobalGolfVariable.R_Agents.Where(Function(x) x.AgentId.Trim.Equals(_AgentId.Trim, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault

            If VOAgent IsNot Nothing Then
                Me.BackColor = VOAgent.Color
                Me.ForeColor = Color.Black

            Else
                Me.BackColor = Color.Black
                Me.ForeColor = Color.White

            End If
            VOAgent = Nothing
        Else
            If _IsCaptainTime Then

                Me.BackColor = _ColorCaptain
                Me.ForeColor = _FontColorCaptain
            Else
                Me.BackColor = Color.White
                Me.ForeColor = Color.Black
            End If

        End If
        PnlSlot1.Invalidate()
        PnlSlot2.Invalidate()
        PnlSlot3.Invalidate()
        PnlSlot4.Invalidate()
    End Sub

    ''' <summary>
    ''' Recomputes every derived visual state from the current fields and slots and refreshes each
    ''' hosted slot. It is Friend, so other types in the assembly can call it.
    ''' </summary>
    Friend Sub _DisplayIt()
        Dim poSlot As R_SelectedPanel

        Dim llContainGDP As Boolean = False

        ' The button is re-enabled on each refresh; only its visibility varies below.
        btnAction.Enabled = True

        If _TimeZone = eTimeZone.None OrElse _IsMaintenance Then
            btnAction.Visible = False
        Else
            ' In caddy mode the button shows when caddies are already assigned, or when every
            ' booked player has checked in. For example, 3 players with 3 checked in and no caddy
            ' shows it, while 3 players with 2 checked in hides it, and 0 players hides it.
            If _IsCaddyAssignment Then
                Dim llCanAssignCaddy As Boolean = False
                If NumberOfCaddy = 0 AndAlso NumberOfPlayer > 0 AndAlso NumberOfPlayer = NumberOfPlayerCI Then
                    llCanAssignCaddy = True
                End If
                If NumberOfCaddy > 0 Then
                    llCanAssignCaddy = True
                End If
                btnAction.Visible = llCanAssignCaddy
            Else
                ' Outside caddy mode, a flight with all four slots taken hides the button, and any
                ' free place shows it.
                If Me.R_SlotCount = 4 Then
                    btnAction.Visible = False

                Else
                    btnAction.Visible = True

                End If
            End If
        End If


        ' Refreshes each hosted slot and notes whether any slot has a reservation type other than
        ' Regular.
        For lnIndex As Integer = 1 To 4
            Select Case lnIndex
                Case 1 : poSlot = PnlSlot1
                Case 2 : poSlot = PnlSlot2
                Case 3 : poSlot = PnlSlot3
                Case 4 : poSlot = PnlSlot4
            End Select

            If poSlot.Controls.Count > 0 Then
                CType(poSlot.Controls(0), R_GolfSlot)._DisplayIt()

                ' The comparison chain reads as (type = Regular) = False, so it is true for any
                ' non-Regular slot.
                If CType(poSlot.Controls(0), R_GolfSlot).R_ReservationType = R_GolfSlot.eReservationType.Regular = False Then
                    llContainGDP = True

                End If
            End If
        Next

        ' The drag handle is active only when every slot is Regular, no caddy is assigned and
        ' fewer than four players have checked out. Pink means some players are checked out; light
        ' blue means none are.
        Dim llRightClickEnabled As Boolean = False
        If llContainGDP = False Then
            llRightClickEnabled = True
            If NumberOfCaddy > 0 OrElse NumberOfPlayerCO = 4 Then
                llRightClickEnabled = False
            End If
        End If

        If llRightClickEnabled Then
            Me.pnlDragDrop.Enabled = True
            If NumberOfPlayerCO > 0 Then
                Me.pnlDragDrop.BackColor = Color.LightPink
            Else
                Me.pnlDragDrop.BackColor = Color.LightSkyBlue
            End If

        Else
            Me.pnlDragDrop.Enabled = False
            Me.pnlDragDrop.BackColor = Color.Transparent

        End If

        If _IsCaddyAssignment Then
            _PnlFlight_EnableDisable(False)
        Else
            ' Whole-flight selection for block and unblock is offered only outside day off,
            ' captain time and maintenance, and only when the flight is empty or already blocked.
            ' This overrides whatever panel state the R_IsCaptainTime setter left.
            If Not Me.R_IsCaptainTime AndAlso Not Me.R_IsDayOff AndAlso Not Me.R_IsMaintenance AndAlso (Me.R_SlotCount = 0 OrElse _IsBlock) Then
                _PnlFlight_EnableDisable(True)
            Else
                _PnlFlight_EnableDisable(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the 1-based positions whose slot (Slot) or panel (Cell) is selected, in ascending
    ''' order, or an empty list when nothing is selected.
    ''' </summary>
    Private Function _GetSelectedSlotOrCellIndex(ByVal peSelectionType As R_GolfFlight.eSelectionType) As List(Of Integer)
        Dim loResult As New List(Of Integer)

        For lnIndex As Integer = 1 To 4
            If _IsSelectedSlotOrCell(peSelectionType, lnIndex) Then
                loResult.Add(lnIndex)
            End If
        Next

        Return loResult
    End Function

    ''' <summary>
    ''' Slot mode deselects the hosted R_GolfSlot where one exists; Cell mode deselects every panel,
    ''' occupied or not.
    ''' </summary>
    Private Sub _UnSelectAllSlotOrCell(ByVal peSelectionType As R_GolfFlight.eSelectionType)
        Dim lpnSlot As R_SelectedPanel

        Try
            For lnIndex As Integer = 1 To 4
                Select Case lnIndex
                    Case 1 : lpnSlot = PnlSlot1
                    Case 2 : lpnSlot = PnlSlot2
                    Case 3 : lpnSlot = PnlSlot3
                    Case 4 : lpnSlot = PnlSlot4
                End Select

                Select Case peSelectionType
                    Case R_GolfFlight.eSelectionType.Slot

                        If lpnSlot.Controls.Count > 0 Then
                            CType(lpnSlot.Controls(0), R_GolfSlot).R_IsSelected = False

                        End If

                    Case R_GolfFlight.eSelectionType.Cell
                        lpnSlot.R_IsSelected = False

                End Select

            Next

        Catch ex As Exception
            Throw ex

        Finally
            lpnSlot = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' A Slot query on an empty panel gives False, and so does a position outside 1 to 4.
    ''' </summary>
    Private Function _IsSelectedSlotOrCell(ByVal peSelectionType As R_GolfFlight.eSelectionType, ByVal pnIndex As Integer) As Boolean
        Dim lpnSlot As R_SelectedPanel
        Dim llResult As Boolean

        Try
            llResult = False
            Select Case pnIndex
                Case 1 : lpnSlot = PnlSlot1
                Case 2 : lpnSlot = PnlSlot2
                Case 3 : lpnSlot = PnlSlot3
                Case 4 : lpnSlot = PnlSlot4
            End Select

            If lpnSlot IsNot Nothing Then

                Select Case peSelectionType
                    Case R_GolfFlight.eSelectionType.Slot
                        If lpnSlot.Controls.Count > 0 Then
                            llResult = CType(lpnSlot.Controls(0), R_GolfSlot).R_IsSelected

                        End If

                    Case R_GolfFlight.eSelectionType.Cell
                        llResult = lpnSlot.R_IsSelected
                End Select
            End If

        Catch ex As Exception
            Throw ex

        Finally
            lpnSlot = Nothing
        End Try


        Return llResult
    End Function

    ''' <summary>
    ''' Adds the slot to the panel first, then gives it its position and owning flight and
    ''' subscribes to its info and selection events. The caller must pass the index of an empty
    ''' panel from 1 to 4.
    ''' </summary>
    Private Sub _BindingControl(ByVal pnIndex As Integer, ByVal poSlot As R_GolfSlot)
        Dim lpnSlot As Panel

        Try
            Select Case pnIndex
                Case 1 : lpnSlot = Me.PnlSlot1
                Case 2 : lpnSlot = Me.PnlSlot2
                Case 3 : lpnSlot = Me.PnlSlot3
                Case 4 : lpnSlot = Me.PnlSlot4
            End Select

            lpnSlot.Controls.Add(poSlot)

            poSlot.C_Index = pnIndex
            poSlot.C_FlightContainer = Me

            poSlot.Dock = DockStyle.Fill

            AddHandler poSlot.R_ShowInfo, AddressOf _OnSlotInfo
            AddHandler poSlot.R_MouseSelectedChanged, AddressOf _OnSlotMouseSelectedChanged

        Catch ex As Exception
            Throw ex

        Finally
            lpnSlot = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reverses _BindingControl: detaches the hosted slot, clears its back references, drops both
    ''' handlers and disposes it, so a removed slot cannot be added again.
    ''' </summary>
    Private Sub _UnBindingControl(ByVal pnIndex As Object)
        Dim lpnSlot As Panel

        Try
            Dim loSlot As R_GolfSlot
            Select Case pnIndex
                Case 1 : lpnSlot = Me.PnlSlot1
                Case 2 : lpnSlot = Me.PnlSlot2
                Case 3 : lpnSlot = Me.PnlSlot3
                Case 4 : lpnSlot = Me.PnlSlot4
            End Select

            If lpnSlot.Controls.Count <= 0 Then
                Exit Sub
            End If

            ' The slot is taken before Controls.Clear, so it can still be unhooked and disposed
            ' afterwards.
            loSlot = CType(lpnSlot.Controls(0), R_GolfSlot)
            lpnSlot.Controls.Clear()

            loSlot.C_FlightContainer = Nothing
            loSlot.C_Index = 0

            RemoveHandler loSlot.R_ShowInfo, AddressOf _OnSlotInfo
            RemoveHandler loSlot.R_MouseSelectedChanged, AddressOf _OnSlotMouseSelectedChanged

            lpnSlot.Controls.Remove(loSlot)

            loSlot.Dispose()
            loSlot = Nothing

        Catch ex As Exception
            Throw ex

        Finally
            lpnSlot = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Keeps slot selection exclusive across the reservation view. Selecting a slot here deselects
    ''' the selected cells in all listed cell flights and any selected slots in another flight, and
    ''' makes this the single slot flight. Deselecting keeps this flight registered while any of its
    ''' slots are still selected.
    ''' </summary>
    Public Sub _OnSlotMouseSelectedChanged(ByVal poSender As Object)
        Dim loSlot As R_GolfSlot = CType(poSender, R_GolfSlot)

        If loSlot.R_IsSelected Then

            'clear selected cell flight
            For Each lo In ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights
                lo.R_UnSelectCell()
            Next
            ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Clear()

            'remove selected slot
            If ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight IsNot Nothing Then
                ' Hash codes are compared to tell whether the registered flight is this same
                ' control; if it is, its other selected slots are kept.
                If ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight.GetHashCode <> Me.GetHashCode Then
                    ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight.R_UnSelectSlot()
                    ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight = Me

                End If
            Else
                ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight = Me

            End If

        Else
            If _GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Slot).Count > 0 Then
                Exit Sub

            End If

            ' Reached only after the last selected slot of this flight was deselected.
            ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Enriches a slot's info before forwarding it. IsSameReservation stays True only when every
    ''' occupied panel holds the same reservation number as the reporting slot, compared trimmed and
    ''' case-insensitively; empty panels are ignored. For example, slots of reservations A, A and B
    ''' give False.
    ''' </summary>
    Private Sub _OnSlotInfo(ByVal poSlotInfo As R_GolfSlot.C_SlotInfo)
        Dim llIsSameReservation As Boolean = True

        For lnIndex As Integer = 1 To 4
            Dim poSlot As R_SelectedPanel

            Select Case lnIndex
                Case 1 : poSlot = PnlSlot1
                Case 2 : poSlot = PnlSlot2
                Case 3 : poSlot = PnlSlot3
                Case 4 : poSlot = PnlSlot4
            End Select

            If poSlot.Controls.Count > 0 Then
                If Not CType(poSlot.Controls(0), R_GolfSlot).R_ReservationNumber.Trim.Equals(poSlotInfo.ReservationNumber.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                    llIsSameReservation = False
                    Exit For
                End If
            End If
        Next

        poSlotInfo.IsSameReservation = llIsSameReservation
        poSlotInfo.Course = _Course
        poSlotInfo.CourseName = _CourseName
        poSlotInfo.CourseDate = _CourseDate
        poSlotInfo.TeeTime = _TeeTime
        poSlotInfo.IsDayOff = _IsDayOff
        poSlotInfo.IsMaintenance = _IsMaintenance
        poSlotInfo.IsCaptainTime = _IsCaptainTime

        RaiseEvent R_SlotInfo(poSlotInfo)
    End Sub

    ''' <summary>
    ''' Cell selection mirrors slot selection. Selecting any cell drops the current slot flight and
    ''' adds this flight to the shared cell-flight list. Deselecting removes it only after its last
    ''' selected cell is cleared.
    ''' </summary>
    Private Sub PnlSlot_R_MouseSelectedChanged(ByVal poSender As Object) Handles PnlSlot1.R_MouseSelectedChanged, PnlSlot2.R_MouseSelectedChanged, PnlSlot3.R_MouseSelectedChanged, PnlSlot4.R_MouseSelectedChanged
        Dim lo As R_SelectedPanel = CType(poSender, R_SelectedPanel)

        If lo.R_IsSelected Then
            If ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight IsNot Nothing Then
                ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight.R_UnSelectSlot()
                ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight = Nothing
            End If

            ' Both branches add this flight only when it is not listed yet, so this path never
            ' lists a flight twice.
            If ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Count > 0 Then
                If Not ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Contains(Me) Then
                    ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Add(Me)

                End If
            Else
                ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Add(Me)

            End If
        Else
            If _GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Cell).Count > 0 Then
                Exit Sub

            End If

            ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Remove(Me)

        End If

    End Sub
    ''' <summary>
    ''' Right-click on a panel raises R_FlightInfo. SelectedEmptyCellCount is 0 when the clicked
    ''' panel itself is not selected; otherwise it is the count of all selected cells in this
    ''' flight, for example 2 when panels 3 and 4 are selected and 3 is clicked.
    ''' </summary>
    Private Sub PnlSlot1_MouseClick(sender As Object, e As MouseEventArgs) Handles PnlSlot1.MouseClick, PnlSlot2.MouseClick, PnlSlot3.MouseClick, PnlSlot4.MouseClick

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right

                Dim lpnSlot As R_SelectedPanel = CType(sender, R_SelectedPanel)
                Dim loFlightInfo As C_FlightInfo

                loFlightInfo.Course = _Course
                loFlightInfo.CourseName = _CourseName
                loFlightInfo.CourseDate = _CourseDate
                loFlightInfo.TeeTime = _TeeTime
                loFlightInfo.IsDayOff = _IsDayOff
                loFlightInfo.IsMaintenance = _IsMaintenance
                loFlightInfo.IsCaptainTime = _IsCaptainTime
                loFlightInfo.TimeZone = _TimeZone
                loFlightInfo.SlotCount = R_SlotCount

                If Not lpnSlot.R_IsSelected Then
                    loFlightInfo.SelectedEmptyCellCount = 0
                Else
                    loFlightInfo.SelectedEmptyCellCount = _GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Cell).Count
                End If

                RaiseEvent R_FlightInfo(loFlightInfo)

        End Select
    End Sub
    ''' <summary>
    ''' Assigns empty tooltip text to the hovered panel. _ToolTip must be set from outside before
    ''' the first hover.
    ''' </summary>
    Private Sub PnlSlot1_MouseHover(sender As Object, e As EventArgs) Handles PnlSlot1.MouseHover, PnlSlot2.MouseHover, PnlSlot3.MouseHover, PnlSlot4.MouseHover
        _ToolTip.SetToolTip(sender, "")
    End Sub

    ''' <summary>
    ''' Ctrl+left-click toggles the flight for block or unblock. ModifierKeys must equal Control
    ''' exactly, so Ctrl with Shift or Alt, or a plain click, does nothing. Right-click on a
    ''' selected flight raises the block action for whichever list holds flights.
    ''' </summary>
    Private Sub PnlFlightSelect_MouseClick(sender As Object, e As MouseEventArgs) Handles PnlFlightSelect.MouseClick
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left

                If Control.ModifierKeys = Keys.Control Then
                    If R_SelectedPanel1.R_IsSelected Then
                        R_SelectedPanel1.R_IsSelected = False

                        ' Removal uses the current block flag, so the flight leaves the list it
                        ' joined as long as R_IsBlock has not changed in between.
                        If _IsBlock Then
                            ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Remove(Me)
                        Else
                            ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Remove(Me)
                        End If

                    Else
                        'check
                        If _IsBlock AndAlso ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Count > 0 Then
                            'in case the agent does not match
                            If ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Where(Function(x) Not x.R_AgentId.Trim.Equals(Me.R_AgentId.Trim, StringComparison.InvariantCultureIgnoreCase)).Count > 0 Then
                                ' Unblocking is kept to one agent at a time. A blocked flight is
                                ' refused when any already selected blocked flight has a different
                                ' agent id, compared trimmed and case-insensitively.
                                Exit Sub

                            End If
                        End If

                        R_SelectedPanel1.R_IsSelected = True


                        'clear selected cell flight
                        For Each lo In ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights
                            lo.R_UnSelectCell()
                        Next
                        ParentGolfReserv._GlobalGolfVariable.R_SelectedCellFlights.Clear()

                        'remove slot flight
                        If ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight IsNot Nothing Then
                            ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight.R_UnSelectSlot()
                            ParentGolfReserv._GlobalGolfVariable.R_SelectedSlotFlight = Nothing
                        End If


                        ' Blocked flights gather in the unblock list and free flights in the block
                        ' list. Choosing one kind deselects and empties the other list, so after
                        ' this step only one list holds flights.
                        If _IsBlock Then
                            'clear block selected golf flight
                            If ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Count > 0 Then
                                _UnSelectFlight(ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights)
                            End If

                            'add select golf flight
                            ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Add(Me)
                        Else
                            'clear un block selected golf flight
                            If ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Count > 0 Then
                                _UnSelectFlight(ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights)
                            End If

                            'add select golf flight
                            ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Add(Me)

                        End If
                    End If

                End If

            Case Windows.Forms.MouseButtons.Right

                ' Right-click does nothing on a flight that is not itself selected.
                If Not R_IsFlightSelected Then Exit Sub

                ' The block list wins when both hold flights. True asks the handler to block,
                ' False to unblock.
                If ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Count > 0 Then
                    RaiseEvent R_BlockUnBlockAction(True, ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights)
                ElseIf ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Count > 0 Then
                    RaiseEvent R_BlockUnBlockAction(False, ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights)
                End If

            Case Else


        End Select
    End Sub
    ''' <summary>
    ''' Enabled shows a misty rose panel; disabled shows a transparent one that lets the flight's
    ''' own background through.
    ''' </summary>
    Private Sub _PnlFlight_EnableDisable(ByVal plEnable As Boolean)

        If plEnable Then
            Me.PnlFlightSelect.Enabled = True
            Me.PnlFlightSelect.BackColor = Color.MistyRose
        Else
            Me.PnlFlightSelect.Enabled = False
            Me.PnlFlightSelect.BackColor = Color.Transparent
        End If


    End Sub
    ''' <summary>
    ''' Deselects each listed flight through its outer panel, then empties the list, which is the
    ''' shared list the caller passed in.
    ''' </summary>
    Private Sub _UnSelectFlight(ByVal loSelectedFlights As List(Of R_GolfFlight))

        For Each lo In loSelectedFlights
            lo.R_IsFlightSelected = False
        Next
        loSelectedFlights.Clear()

    End Sub
#End Region

#Region " Control Event "
    ''' <summary>
    ''' The same button raises either a caddy assignment or a flight action, depending only on
    ''' IsCaddyAssignment at click time. Its visibility was already decided in _DisplayIt.
    ''' </summary>
    Private Sub btnAction_Click(sender As Object, e As EventArgs) Handles btnAction.Click

        If _IsCaddyAssignment Then
            Dim loCaddyAssignmentInfo As C_CaddyAssigmentInfo
            loCaddyAssignmentInfo.Course = _Course
            loCaddyAssignmentInfo.CourseName = _CourseName
            loCaddyAssignmentInfo.CourseDate = _CourseDate
            loCaddyAssignmentInfo.TeeTime = _TeeTime
            loCaddyAssignmentInfo.IsDayOff = _IsDayOff
            loCaddyAssignmentInfo.IsCaptainTime = _IsCaptainTime
            loCaddyAssignmentInfo.CaddyId = _CaddyId
            loCaddyAssignmentInfo.CaddyName = _CaddyName
            loCaddyAssignmentInfo.NumberOfCaddy = _NumberOfCaddy
            loCaddyAssignmentInfo.NumberOfCart = _NumberOfCart
            loCaddyAssignmentInfo.NumberOfPlayer = _NumberOfPlayer
            loCaddyAssignmentInfo.NumberOfPlayerCI = _NumberOfPlayerCI
            loCaddyAssignmentInfo.NumberOfPlayerCO = _NumberOfPlayerCO
            loCaddyAssignmentInfo.NumberOfRequestCaddy = _NumberOfRequestCaddy
            loCaddyAssignmentInfo.NumberOfRequestCart = _NumberOfRequestCart

            RaiseEvent R_CaddyAssignment(loCaddyAssignmentInfo)
        Else
            Dim loFlightInfo As C_FlightInfo

            loFlightInfo.Course = _Course
            loFlightInfo.CourseName = _CourseName
            loFlightInfo.CourseDate = _CourseDate
            loFlightInfo.TeeTime = _TeeTime
            loFlightInfo.IsDayOff = _IsDayOff
            loFlightInfo.IsMaintenance = _IsMaintenance
            loFlightInfo.IsCaptainTime = _IsCaptainTime
            loFlightInfo.TimeZone = _TimeZone
            loFlightInfo.SlotCount = R_SlotCount

            ' Unlike the right-click path, this always counts every selected cell of the flight.
            loFlightInfo.SelectedEmptyCellCount = _GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Cell).Count

            RaiseEvent R_FlightButton(loFlightInfo)
        End If
    End Sub

    ''' <summary>
    ''' A drag starts unless no slot is selected while some players have checked out, so the whole
    ''' flight cannot be dragged once anyone in it has checked out. DoDragDrop blocks until the drop
    ''' ends and carries this flight itself as the data.
    ''' </summary>
    Private Sub pnlDragDrop_MouseDown(sender As Object, e As MouseEventArgs) Handles pnlDragDrop.MouseDown
        _IsValidDragData = False

        If _GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Slot).Count = 0 AndAlso NumberOfPlayerCO > 0 Then
            ' checked-out players remain in this flight
        Else
            ' do drag drop
            pnlDragDrop.DoDragDrop(Me, DragDropEffects.Move)
        End If
    End Sub
    ''' <summary>
    ''' Accepts a Move of another flight that has a time zone onto a flight not under maintenance.
    ''' It then checks capacity against this flight's usable places, which are 4 minus the
    ''' checked-out players.
    ''' </summary>
    Private Sub pnlDragDrop_DragEnter(sender As Object, e As DragEventArgs) Handles pnlDragDrop.DragEnter
        Dim loFlight As R_GolfFlight

        Try
            e.Effect = DragDropEffects.None

            ' Any failure to read the data as a flight is swallowed, leaving loFlight Nothing, so
            ' the drag is ignored.
            loFlight = CType(e.Data.GetData(GetType(R_GolfFlight)), R_GolfFlight)

        Catch ex As Exception

        End Try


        If loFlight Is Nothing Then
            Exit Sub
        End If

        ' Hash codes are compared to exclude dropping a flight onto itself.
        If e.AllowedEffect = DragDropEffects.Move AndAlso Not loFlight.GetHashCode.Equals(Me.GetHashCode) AndAlso loFlight.R_TimeZone <> eTimeZone.None AndAlso Not _IsMaintenance Then
            Dim lnSelectedSlotCount As Integer
            Dim lnFromFlightSlotCount As Integer
            Dim lnToFlightSlotCount As Integer


            e.Effect = DragDropEffects.Move
            _IsValidDragData = True

            'swap always enabled
            _IsSwapping = True
            _IsSwapWoSelected = False
            _IsCheckSwapWarning = False

            lnSelectedSlotCount = loFlight._GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Slot).Count

            ' With selected source slots, only those must fit. For example, 3 selected onto a
            ' flight with 2 checked out exceeds its 2 usable places and is refused. Without a
            ' selection the whole source flight must fit, and the swap then uses every slot.
            If lnSelectedSlotCount > 0 Then
                lnFromFlightSlotCount = R_SlotCount
                lnToFlightSlotCount = loFlight.R_SlotCount

                If lnSelectedSlotCount > (4 - Me.NumberOfPlayerCO) Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If

            Else
                If loFlight.R_SlotCount > (4 - Me.NumberOfPlayerCO) Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                _IsSwapWoSelected = True
            End If

        End If

        loFlight = Nothing
    End Sub

    ''' <summary>
    ''' Turns a valid drop into either a swap event or a plain move event. In both cases this
    ''' control only reports what was chosen and leaves the actual change to the handler.
    ''' </summary>
    Private Sub pnlDragDrop_DragDrop(sender As Object, e As DragEventArgs) Handles pnlDragDrop.DragDrop
        Dim ltSlots As List(Of R_GolfSlot) = Nothing

        Dim lcOneSlot As R_GolfSlot
        Dim loChooseSlot As R_GolfChooseSlotTarget = Nothing

        Dim lcDragFromInfo As C_DragFromInfo
        Dim lcDropToInfo As C_DropToInfo
        Dim lcSwapFromInfo As C_SwapFromInfo
        Dim lcSwapToInfo As C_SwapToInfo

        Try
            If _IsValidDragData Then
                Dim lcSourceFlight As R_GolfFlight

                Dim llCancel As Boolean

                ' The source flight is read again from the drag data; DragEnter has already
                ' accepted it as a flight.
                lcSourceFlight = CType(e.Data.GetData(GetType(R_GolfFlight)), R_GolfFlight)
                ltSlots = New List(Of R_GolfSlot)

                ' _IsSwapping is always True here after DragEnter, so every drop starts down the
                ' swap path and reaches the move path only through the jumps to continuecheck.
                If _IsSwapping Then
                    'Get FromFlight Slot
                    For lnIndex As Integer = 1 To 4
                        lcOneSlot = lcSourceFlight.R_GetSlotAt(lnIndex)

                        If lcOneSlot Is Nothing Then
                            Continue For
                        End If

                        ' Without a selection every occupied source slot is swapped; with one,
                        ' only the selected slots.
                        If Not _IsSwapWoSelected AndAlso Not lcOneSlot.R_IsSelected Then
                            Continue For
                        End If

                        ltSlots.Add(lcOneSlot)
                    Next

                    'Get ToFlight Slot
                    Dim ltToPlayerSlots As List(Of R_GolfSlot) = New List(Of R_GolfSlot)
                    Dim lnCheckOut As Integer = 0

                    For lnIndex As Integer = 1 To 4
                        lcOneSlot = R_GetSlotAt(lnIndex)
                        If lcOneSlot Is Nothing Then
                            Continue For
                        End If

                        ' Checked-out players of this flight are only counted and never offered
                        ' for swapping.
                        If lcOneSlot.R_PlayerStatus = R_GolfSlot.ePlayerStatus.CheckOut Then
                            lnCheckOut += 1

                        Else
                            ltToPlayerSlots.Add(lcOneSlot)

                        End If
                    Next

                    If Not _IsSwapWoSelected Then
                        'only the selected slots
                        loChooseSlot = New R_GolfChooseSlotTarget
                        ' Min is how many target players must leave so the selected ones fit:
                        ' selected count minus free places, where free places are 4 minus
                        ' checked-out players minus other players. For example, 3 selected with 0
                        ' checked out and 3 players gives 3 - 1 = 2. Max is the room left in the
                        ' source once the selected slots leave, for example 2 for a 4-slot source
                        ' with 2 selected. Max is then capped at the number of target players.
                        Dim lnMinSelected As Integer = ltSlots.Count - (4 - NumberOfPlayerCO - ltToPlayerSlots.Count)
                        Dim lnMaxSelected As Integer = 4 - (lcSourceFlight.R_SlotCount - ltSlots.Count)

                        If lnMinSelected < 0 Then
                            lnMinSelected = 0
                        End If
                        If lnMaxSelected > ltToPlayerSlots.Count Then
                            lnMaxSelected = ltToPlayerSlots.Count
                        End If

                        'NOTE Min max handle
                        If ltToPlayerSlots.Count = 0 Then
                            'Not Possible to swap any more'
                            _IsSwapping = False
                            ' With no swappable players on the target, the drop becomes a plain
                            ' move of the selected slots. ltSlots is emptied because the move path
                            ' refills it.
                            ltSlots.Clear()
                            GoTo continuecheck
                        End If

                        With loChooseSlot
                            ._cCaption = R_Common.R_Utility.R_GetMessage("LanreNixResources" _
                                            , "ChooseMinMax", _
                                            Threading.Thread.CurrentThread.CurrentUICulture _
                                            , "R_FrontEnd_msgrsc", False _
                           )
                            ' Placeholders {1} to {4} in the caption receive the min, the max,
                            ' this course and the trimmed tee time.
                            ._cCaption = ._cCaption.Replace("{1}", lnMinSelected.ToString()).Replace("{2}", lnMaxSelected.ToString()).Replace("{3}", _Course.ToString()).Replace("{4}", _TeeTime.Trim)
                            ._cMsgMinValidation = R_Common.R_Utility.R_GetMessage("LanreNixResources" _
                                            , "ChooseMin", _
                                            Threading.Thread.CurrentThread.CurrentUICulture _
                                            , "R_FrontEnd_msgrsc", False _
                           ) + " " + lnMinSelected.ToString()
                            ._cMsgMaxValidation = R_Common.R_Utility.R_GetMessage("LanreNixResources" _
                                           , "ChooseMax", _
                                           Threading.Thread.CurrentThread.CurrentUICulture _
                                           , "R_FrontEnd_msgrsc", False _
                          ) + " " + lnMaxSelected.ToString()
                            ._nMinSelect = lnMinSelected
                            ._nMaxSelect = lnMaxSelected

                            ' The chooser shows the name, sequence, status and rate code of each
                            ' swappable target player.
                            ._oPlayers = ltToPlayerSlots.Select(Function(x) New R_GolfChooseSlotTarget.InnerPlayer With {.PlayerName = x.R_ReservationName, .PlayerSequence = x.R_PlayerSequence, .PlayerStatus = x.R_PlayerStatus, .RateCode = x.RateCode}).ToList
                        End With

                        ' Cancelling the dialog abandons the whole drop without any event. The
                        ' dialog is disposed here and set to Nothing, so the Finally block does
                        ' not dispose it again.
                        If loChooseSlot.ShowDialog(Me) = DialogResult.Cancel Then
                            loChooseSlot._oPlayers.Clear()
                            loChooseSlot._oSelectedPlayers.Clear()
                            loChooseSlot.Dispose()
                            loChooseSlot = Nothing
                            Exit Sub
                        Else

                            ' Choosing nobody falls back to a plain move of the selected slots, as
                            ' in the no-player case above.
                            If loChooseSlot._oSelectedPlayers.Count = 0 Then
                                'Not Possible to swap any more'
                                _IsSwapping = False
                                ltSlots.Clear()
                                GoTo continuecheck
                            End If
                        End If
                        'NOTE Min max handle finish

                        ' Each chosen player is one of _oPlayers, which keeps the order of
                        ' ltToPlayerSlots, so its index there gives its slot.
                        ltToPlayerSlots = loChooseSlot._oSelectedPlayers.Select(Function(x) ltToPlayerSlots(loChooseSlot._oPlayers.IndexOf(x))).ToList
                    Else
                        'swap all slots'
                        'no need to do anything'

                    End If

                    ' The snapshots are filled from property values at drop time;
                    ' SelectedEmptyCellCount stays 0 in these structures.
                    With lcSwapFromInfo.FromFlight
                        .Course = lcSourceFlight.R_Course
                        .CourseName = lcSourceFlight.R_CourseName
                        .CourseDate = lcSourceFlight.R_CourseDate
                        .TeeTime = lcSourceFlight.R_TeeTime
                        .IsDayOff = lcSourceFlight.R_IsDayOff
                        .IsMaintenance = lcSourceFlight.R_IsMaintenance
                        .IsCaptainTime = lcSourceFlight.R_IsCaptainTime
                        .TimeZone = lcSourceFlight.R_TimeZone
                        .SlotCount = lcSourceFlight.R_SlotCount
                    End With
                    lcSwapFromInfo.FromSlots = New List(Of R_GolfSlot.C_SlotInfo)
                    For Each lcSlot In ltSlots
                        Dim lSlotInfo As New R_GolfSlot.C_SlotInfo

                        lSlotInfo.HoleSequence = lcSlot.R_HoleSequence
                        lSlotInfo.NumberOfHoles = lcSlot.R_NumberOfHoles
                        lSlotInfo.ReservationName = lcSlot.R_ReservationName
                        lSlotInfo.ReservationNumber = lcSlot.R_ReservationNumber
                        lSlotInfo.ReservationStatus = lcSlot.R_ReservationStatus
                        lSlotInfo.ReservationType = lcSlot.R_ReservationType
                        lSlotInfo.IsSelected = lcSlot.R_IsSelected
                        lSlotInfo.PlayerStatus = lcSlot.R_PlayerStatus
                        lSlotInfo.PlayerSequence = lcSlot.R_PlayerSequence

                        lcSwapFromInfo.FromSlots.Add(lSlotInfo)
                    Next

                    With lcSwapToInfo.ToFlight
                        .Course = Me.R_Course
                        .CourseName = Me.R_CourseName
                        .CourseDate = Me.R_CourseDate
                        .TeeTime = Me.R_TeeTime
                        .IsDayOff = Me.R_IsDayOff
                        .IsMaintenance = Me.R_IsMaintenance
                        .IsCaptainTime = Me.R_IsCaptainTime
                        .TimeZone = Me.R_TimeZone
                        .SlotCount = Me.R_SlotCount
                    End With
                    lcSwapToInfo.ToSlots = New List(Of R_GolfSlot.C_SlotInfo)
                    For Each lcSlot In ltToPlayerSlots
                        Dim lSlotInfo As New R_GolfSlot.C_SlotInfo

                        lSlotInfo.HoleSequence = lcSlot.R_HoleSequence
                        lSlotInfo.NumberOfHoles = lcSlot.R_NumberOfHoles
                        lSlotInfo.ReservationName = lcSlot.R_ReservationName
                        lSlotInfo.ReservationNumber = lcSlot.R_ReservationNumber
                        lSlotInfo.ReservationStatus = lcSlot.R_ReservationStatus
                        lSlotInfo.ReservationType = lcSlot.R_ReservationType
                        lSlotInfo.IsSelected = lcSlot.R_IsSelected
                        lSlotInfo.PlayerStatus = lcSlot.R_PlayerStatus
                        lSlotInfo.PlayerSequence = lcSlot.R_PlayerSequence

                        lcSwapToInfo.ToSlots.Add(lSlotInfo)
                    Next

                    ' After a swap, cancelled or not, the move path below is skipped because
                    ' _IsSwapping is still True.
                    llCancel = False
                    RaiseEvent R_SwapAction(lcSwapFromInfo, lcSwapToInfo, llCancel)
                    If llCancel Then
                        Exit Sub
                    End If

                End If
' Jump target for drops that fall back from a swap to a plain move.
continuecheck:
                If Not _IsSwapping Then
                    'Get All Slot Selected
                    For Each lnIndex In lcSourceFlight._GetSelectedSlotOrCellIndex(R_GolfFlight.eSelectionType.Slot)
                        ' Refills the emptied list with the source's selected slots in position
                        ' order.
                        ltSlots.Add(lcSourceFlight.R_GetSlotAt(lnIndex))
                    Next

                    With lcDragFromInfo.FromFlight
                        .Course = lcSourceFlight.R_Course
                        .CourseName = lcSourceFlight.R_CourseName
                        .CourseDate = lcSourceFlight.R_CourseDate
                        .TeeTime = lcSourceFlight.R_TeeTime
                        .IsDayOff = lcSourceFlight.R_IsDayOff
                        .IsMaintenance = lcSourceFlight.R_IsMaintenance
                        .IsCaptainTime = lcSourceFlight.R_IsCaptainTime
                        .TimeZone = lcSourceFlight.R_TimeZone
                        .SlotCount = lcSourceFlight.R_SlotCount
                    End With
                    lcDragFromInfo.FromSlots = New List(Of R_GolfSlot.C_SlotInfo)
                    For Each lcSlot In ltSlots
                        Dim lSlotInfo As New R_GolfSlot.C_SlotInfo

                        lSlotInfo.HoleSequence = lcSlot.R_HoleSequence
                        lSlotInfo.NumberOfHoles = lcSlot.R_NumberOfHoles
                        lSlotInfo.ReservationName = lcSlot.R_ReservationName
                        lSlotInfo.ReservationNumber = lcSlot.R_ReservationNumber
                        lSlotInfo.ReservationStatus = lcSlot.R_ReservationStatus
                        lSlotInfo.ReservationType = lcSlot.R_ReservationType
                        lSlotInfo.IsSelected = lcSlot.R_IsSelected
                        lSlotInfo.PlayerStatus = lcSlot.R_PlayerStatus
                        lSlotInfo.PlayerSequence = lcSlot.R_PlayerSequence

                        lcDragFromInfo.FromSlots.Add(lSlotInfo)
                    Next

                    ' Only the target flight's context is sent, since a move takes none of its
                    ' slots.
                    With lcDropToInfo.ToFlight
                        .Course = Me.R_Course
                        .CourseName = Me.R_CourseName
                        .CourseDate = Me.R_CourseDate
                        .TeeTime = Me.R_TeeTime
                        .IsDayOff = Me.R_IsDayOff
                        .IsMaintenance = Me.R_IsMaintenance
                        .IsCaptainTime = Me.R_IsCaptainTime
                        .TimeZone = Me.R_TimeZone
                        .SlotCount = Me.R_SlotCount
                    End With

                    llCancel = False
                    RaiseEvent R_DragDropAction(lcDragFromInfo, lcDropToInfo, llCancel)
                    If llCancel Then
                        Exit Sub
                    End If

                End If
            End If
        Catch ex As Exception
            Throw ex

        Finally
            ' Runs on every exit, including cancels and exceptions. It empties the slot list and
            ' disposes the dialog if it is still held.
            If ltSlots IsNot Nothing Then
                ltSlots.Clear()
                ltSlots = Nothing

            End If
            If loChooseSlot IsNot Nothing Then
                loChooseSlot.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the flag that DragEnter set for the drag that is now leaving.
    ''' </summary>
    Private Sub pnlDragDrop_DragLeave(sender As Object, e As EventArgs) Handles pnlDragDrop.DragLeave
        _IsValidDragData = False
    End Sub

#End Region


End Class
