''' <summary>
''' Draws one hotel room as a coloured tile. The room status picks the tile's back colour and the
''' room-number label's text colour, and a row of small icon panels is shown or hidden according to
''' the status and the dirty, inspection, warning, smoking and boolean flags. Every status setter
''' and every boolean flag setter stores its field and then calls CheckVisibility, which rebuilds
''' both the panel visibility and the R_ToolTip text from all current fields, so the final display
''' depends only on the last values set, not on the order they were set in. R_RoomStatusDirection
''' rearranges the two flow panels and fixes the minimum size through the overridden MinimumSize.
''' GetSizeAndLocation and SetSizeAndLocation turn position, size, direction and room number into
''' strings and back. A transparent panel on top forwards its mouse events as the control's own.
''' </summary>
Public Class R_RoomButton

#Region "enum"
    ''' <summary>
    ''' Layout of the two icon flow panels. The numeric values 0 and 1 are what GetSizeAndLocation
    ''' writes into RoomDirection and what SetSizeAndLocation converts back.
    ''' </summary>
    Enum eRoomStatusDirection
        LeftToRight = 0
        TopToDown = 1
    End Enum

    ''' <summary>
    ''' Main room state. It alone chooses the tile colours, and CheckVisibility uses it to decide
    ''' which icons are allowed at all.
    ''' </summary>
    Enum eRoomStatus
        Vacant = 0
        Occupied = 1
        [House_Use] = 2
        [Check_Out] = 3
        [Out_Of_Inventory] = 4
        Maintenance = 5
        Blocked = 6
    End Enum

    ''' <summary>
    ''' Picks the dirty icon's image. The icon itself appears only for Vacant, Occupied and
    ''' House_Use rooms.
    ''' </summary>
    Enum eDirtyStatus
        Clean = 0
        Dirty = 1
    End Enum

    ''' <summary>
    ''' None hides the inspection icon entirely. The other two values only swap its image.
    ''' </summary>
    Enum eInspectedStatus
        None = 0
        Inspected = 1
        [Not_Inspected] = 2
    End Enum

    ''' <summary>
    ''' Normal hides the warning icon. Either other value shows it, but only on an Occupied room.
    ''' </summary>
    Enum eWarningStatus
        Normal = 0
        [No_Luggage] = 1
        [Sleep_Out] = 2
    End Enum

    ''' <summary>
    ''' None hides the smoking icon. The other values show it whatever the room status is.
    ''' </summary>
    Enum eSmokingStatus
        None = 0
        Smoking = 1
        [Non_Smoking] = 2
    End Enum
#End Region

#Region "Variable"
    ''' <summary>
    ''' Mirrored into lblRoomNo by the R_RoomNumber setter.
    ''' </summary>
    Private _RoomNumber As String = ""

    ''' <summary>
    ''' Fixed culture used to format and parse the stored integers, so the saved strings read back
    ''' the same on any machine culture.
    ''' </summary>
    Private _EnCultureInfo As Globalization.CultureInfo = New Globalization.CultureInfo("en")
    ''' <summary>
    ''' Written only through the R_RoomStatusDirection setter, which also updates the two
    ''' minimum-size fields below.
    ''' </summary>
    Private _RoomStatusDirection As eRoomStatusDirection = eRoomStatusDirection.LeftToRight
    ''' <summary>
    ''' The overridden MinimumSize setter ignores its argument and always applies these two fields,
    ''' so they are the only real source of the minimum size.
    ''' </summary>
    Private _MinSizeWidth As Integer = 110
    Private _MinSizeHeight As Integer = 65

    ''' <summary>
    ''' The colour pairs below are read only when R_RoomStatus is assigned. Changing a colour
    ''' property alone does not repaint the tile until the status is set again.
    ''' </summary>
    Private _RoomStatus As eRoomStatus = eRoomStatus.Vacant
    Private _ColorVacant As Color = Color.Green
    Private _FontColorVacant As Color = Color.White
    Private _ColorOccupied As Color = Color.Red
    Private _FontColorOccupied As Color = Color.White
    Private _ColorHouseUse As Color = Color.Plum
    Private _FontColorHouseUse As Color = Color.Black
    Private _ColorCheckOut As Color = Color.PowderBlue
    Private _FontColorCheckOut As Color = Color.Black
    Private _ColorOutOfInventory As Color = Color.SaddleBrown
    Private _FontColorOutOfInventory As Color = Color.White
    Private _ColorMaintenance As Color = Color.DarkOrange
    Private _FontColorMaintenance As Color = Color.White
    Private _ColorBlocked As Color = Color.DimGray
    Private _FontColorBlocked As Color = Color.White

    ''' <summary>
    ''' These defaults are overwritten in the constructor, which assigns the fields directly so no
    ''' setter or CheckVisibility runs until R_RoomStatus is set.
    ''' </summary>
    Private _DirtyStatus As eDirtyStatus = eDirtyStatus.Clean
    Private _InspectedStatus As eInspectedStatus = eInspectedStatus.Inspected
    Private _WarningStatus As eWarningStatus = eWarningStatus.Normal
    Private _SmokingStatus As eSmokingStatus = eSmokingStatus.None

    ''' <summary>
    ''' Visibility flags for individual icons. Each one is still filtered by room status inside
    ''' CheckVisibility, except connecting and disability.
    ''' </summary>
    Private _isExpectedArrival As Boolean = False
    Private _IsDueOut As Boolean = False
    Private _IsDiscrepancy As Boolean = False
    Private _IsExtraBed As Boolean = False
    Private _IsConnecting As Boolean = False
    Private _IsDisability As Boolean = False

    ''' <summary>
    ''' Placeholder text. It is replaced the first time CheckVisibility runs, which the constructor
    ''' triggers through R_RoomStatus.
    ''' </summary>
    Private _ToolTip As String = "test" & vbCrLf & "nih"

#End Region

#Region "Structure"
    ''' <summary>
    ''' Every field is a string so the whole layout can be persisted as text. Numbers are formatted
    ''' with the fixed "en" culture, and RoomDirection holds "0" or "1".
    ''' </summary>
    Public Structure R_RoomProperties
        Dim RoomNumber As String
        Dim RoomDirection As String
        Dim Left As String
        Dim Top As String
        Dim Width As String
        Dim Height As String
    End Structure
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Order matters here. The fields are assigned without setters, and R_RoomStatus is assigned
    ''' last so its single CheckVisibility call sees every flag already in place.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' The transparent panel must sit above the label and icon panels so it receives the mouse
        ' events that the handlers at the end forward to this control.
        R_TransparentPanel1.BringToFront()

        ' With these values and R_RoomStatus = Occupied, the tooltip ends up as: Room Status :
        ' Occupied, Clean, Not_Inspected, No_Luggage, Extra Bed, Expected Arrival, Due Out,
        ' Discrepancy, Smoking, Connecting Room and Disability Room.
        _DirtyStatus = eDirtyStatus.Clean
        _InspectedStatus = eInspectedStatus.Not_Inspected
        _WarningStatus = eWarningStatus.No_Luggage
        _SmokingStatus = eSmokingStatus.Smoking

        _isExpectedArrival = True
        _IsDueOut = True
        _IsDiscrepancy = True
        _IsExtraBed = True
        _IsConnecting = True
        _IsDisability = True

        ' These go through the setters so the label text, the flow-panel layout and the
        ' MinimumSize are initialised as well as the fields.
        R_RoomNumber = ""
        R_RoomStatusDirection = eRoomStatusDirection.LeftToRight

        ' Only these six icons get an image here. The dirty, inspected, warning and smoking images
        ' are assigned by their own setters, which this constructor bypasses.
        pnlExpectedArrival.BackgroundImage = My.Resources.RmSta_ExpectedArrival
        pnlDueOut.BackgroundImage = My.Resources.RmSta_DueOut
        pnlDiscrepancy.BackgroundImage = My.Resources.RmSta_Discrepancy
        pnlExtraBed.BackgroundImage = My.Resources.RmSta_ExtraBed
        pnlConnecting.BackgroundImage = My.Resources.RmSta_Connecting
        pnlDisability.BackgroundImage = My.Resources.RmSta_Disability

        ' This call applies the Occupied colours and runs CheckVisibility, which builds the first
        ' real tooltip.
        R_RoomStatus = eRoomStatus.Occupied
        
    End Sub
#End Region

#Region "R_Function Member"
    'Ditambahkan supaya kalau posisi button ini berubah bisa tetap disimpan
    Public Function GetSizeAndLocation() As R_RoomProperties
        ' Snapshot of the current bounds, direction and room number, all as strings, in the form
        ' SetSizeAndLocation expects back.
        Dim loResult As R_RoomProperties

        loResult.RoomNumber = _RoomNumber
        ' Casts the enum to its number first, so LeftToRight is stored as "0" and TopToDown as
        ' "1", not as the member name.
        loResult.RoomDirection = CInt(_RoomStatusDirection).ToString

        ' Integer formatting with the "en" culture produces plain digits with a leading minus sign
        ' when negative. This is what Integer.Parse in SetSizeAndLocation accepts.
        loResult.Left = Me.Left.ToString(_EnCultureInfo)
        loResult.Top = Me.Top.ToString(_EnCultureInfo)
        loResult.Width = Me.Width.ToString(_EnCultureInfo)
        loResult.Height = Me.Height.ToString(_EnCultureInfo)

        Return loResult
    End Function

    ''' <summary>
    ''' Restores a snapshot from GetSizeAndLocation. Integer.Parse throws on empty or non-numeric
    ''' text, and any property already assigned before the failing line stays changed.
    ''' </summary>
    Public Sub SetSizeAndLocation(poRoomProperties As R_RoomProperties)
        Me.Left = Integer.Parse(poRoomProperties.Left, _EnCultureInfo)
        Me.Top = Integer.Parse(poRoomProperties.Top, _EnCultureInfo)
        ' RoomDirection is converted with CInt, then implicitly to the enum. Direction is applied
        ' before Width and Height, so the minimum size already matches the restored layout when
        ' the size is assigned.
        Me.R_RoomStatusDirection = CInt(poRoomProperties.RoomDirection)
        Me.Width = Integer.Parse(poRoomProperties.Width, _EnCultureInfo)
        Me.Height = Integer.Parse(poRoomProperties.Height, _EnCultureInfo)
        Me.R_RoomNumber = poRoomProperties.RoomNumber
    End Sub
#End Region

#Region "Public Property"

    ''' <summary>
    ''' Read-only text that CheckVisibility rebuilds whenever a status or flag changes. Callers must
    ''' read it again after such changes to get current content.
    ''' </summary>
    Public ReadOnly Property R_ToolTip As String
        Get
            Return _ToolTip
        End Get
    End Property

    ''' <summary>
    ''' DefaultValue tells the designer to skip serialising the property when it equals the empty
    ''' string.
    ''' </summary>
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_RoomNumber As String
        Get
            Return _RoomNumber
        End Get
        Set(value As String)
            ' Changing the room number does not call CheckVisibility, because the tooltip does not
            ' include the number.
            _RoomNumber = value
            lblRoomNo.Text = _RoomNumber
        End Set
    End Property

    ''' <summary>
    ''' The designer treats 0, which is LeftToRight, as the default and omits it from generated
    ''' code.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_RoomStatusDirection As eRoomStatusDirection
        Get
            Return _RoomStatusDirection
        End Get
        Set(value As eRoomStatusDirection)
            _RoomStatusDirection = value
            ' LeftToRight docks the flow panels at top and bottom and flows them sideways, with a
            ' minimum of 110 by 65. TopToDown docks them left and right and flows them downwards,
            ' with a minimum of 60 by 110. A value outside the enum leaves the panels and minimum
            ' fields as they were.
            Select Case _RoomStatusDirection
                Case eRoomStatusDirection.LeftToRight
                    Fpnl1.FlowDirection = FlowDirection.LeftToRight
                    Fpnl1.Dock = DockStyle.Top
                    Fpnl2.FlowDirection = FlowDirection.LeftToRight
                    Fpnl2.Dock = DockStyle.Bottom
                    _MinSizeWidth = 110
                    _MinSizeHeight = 65
                Case eRoomStatusDirection.TopToDown
                    Fpnl1.FlowDirection = FlowDirection.TopDown
                    Fpnl1.Dock = DockStyle.Left
                    Fpnl2.FlowDirection = FlowDirection.TopDown
                    Fpnl2.Dock = DockStyle.Right
                    _MinSizeWidth = 60
                    _MinSizeHeight = 110
            End Select
            ' The Size passed here is ignored by the override. The assignment only makes the
            ' control re-apply the fields just updated.
            MinimumSize = New Size(_MinSizeWidth, _MinSizeHeight)
        End Set
    End Property

#Region "Room Status Color"
    ''' <summary>
    ''' Background colour for Vacant tiles. Like every colour property in this region, the setter
    ''' only stores the value.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorVacant As Color
        Get
            Return _ColorVacant
        End Get
        Set(value As Color)
            _ColorVacant = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorVacant As Color
        Get
            Return _FontColorVacant
        End Get
        Set(value As Color)
            _FontColorVacant = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorOccupied As Color
        Get
            Return _ColorOccupied
        End Get
        Set(value As Color)
            _ColorOccupied = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorOccupied As Color
        Get
            Return _FontColorOccupied
        End Get
        Set(value As Color)
            _FontColorOccupied = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorHouseUse As Color
        Get
            Return _ColorHouseUse
        End Get
        Set(value As Color)
            _ColorHouseUse = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorHouseUse As Color
        Get
            Return _FontColorHouseUse
        End Get
        Set(value As Color)
            _FontColorHouseUse = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorCheckOut As Color
        Get
            Return _ColorCheckOut
        End Get
        Set(value As Color)
            _ColorCheckOut = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorCheckOut As Color
        Get
            Return _FontColorCheckOut
        End Get
        Set(value As Color)
            _FontColorCheckOut = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorOutOfInventory As Color
        Get
            Return _ColorOutOfInventory
        End Get
        Set(value As Color)
            _ColorOutOfInventory = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorOutOfInventory As Color
        Get
            Return _FontColorOutOfInventory
        End Get
        Set(value As Color)
            _FontColorOutOfInventory = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorMaintenance As Color
        Get
            Return _ColorMaintenance
        End Get
        Set(value As Color)
            _ColorMaintenance = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorMaintenance As Color
        Get
            Return _FontColorMaintenance
        End Get
        Set(value As Color)
            _FontColorMaintenance = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_ColorBlocked As Color
        Get
            Return _ColorBlocked
        End Get
        Set(value As Color)
            _ColorBlocked = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_FontColorBlocked As Color
        Get
            Return _FontColorBlocked
        End Get
        Set(value As Color)
            _FontColorBlocked = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Setting the status recolours the tile and then re-evaluates every icon, because most icon
    ''' rules depend on the status.
    ''' </summary>
    Public Property R_RoomStatus As eRoomStatus
        Get
            Return _RoomStatus
        End Get
        Set(value As eRoomStatus)
            _RoomStatus = value
            ' A value outside the enum matches no case, so the current colours stay and only
            ' CheckVisibility runs.
            Select Case value
                Case eRoomStatus.Blocked
                    Me.BackColor = _ColorBlocked
                    lblRoomNo.ForeColor = _FontColorBlocked
                Case eRoomStatus.Check_Out
                    Me.BackColor = _ColorCheckOut
                    lblRoomNo.ForeColor = _FontColorCheckOut
                Case eRoomStatus.House_Use
                    Me.BackColor = _ColorHouseUse
                    lblRoomNo.ForeColor = _FontColorHouseUse
                Case eRoomStatus.Maintenance
                    Me.BackColor = _ColorMaintenance
                    lblRoomNo.ForeColor = _FontColorMaintenance
                Case eRoomStatus.Occupied
                    Me.BackColor = _ColorOccupied
                    lblRoomNo.ForeColor = _FontColorOccupied
                Case eRoomStatus.Out_Of_Inventory
                    Me.BackColor = _ColorOutOfInventory
                    lblRoomNo.ForeColor = _FontColorOutOfInventory
                Case eRoomStatus.Vacant
                    Me.BackColor = _ColorVacant
                    lblRoomNo.ForeColor = _FontColorVacant
            End Select

            CheckVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Recomputes all icon visibility and the tooltip from scratch from the current fields. Each
    ''' panel is first hidden and then shown only if its rule holds. Each visible icon adds one "* "
    ''' line to the tooltip in a fixed order, so calling it repeatedly gives the same result.
    ''' </summary>
    Private Sub CheckVisibility()
        ' True here means the room is not under maintenance. A Maintenance room skips every
        ' status-based icon and keeps only the smoking, connecting and disability ones.
        Dim llMaintenance As Boolean = True
        Dim llDirty, llInspected, llWarning, llExpectedArrival, llDueOut, llDiscrepancy, llExtraBed, llSmoking, llConnecting, llDisability As Boolean

        If Me.R_RoomStatus = eRoomStatus.Maintenance Then
            llMaintenance = False
        End If

        ' Enum ToString gives the member name, so underscored statuses read as, for example, "Room
        ' Status : Check_Out".
        _ToolTip = "* Room Status : " & Me.R_RoomStatus.ToString().Trim()

        If llMaintenance Then
            pnlDirty.Visible = False
            ' The dirty icon shows for these three statuses whether the room is clean or dirty.
            ' R_DirtyStatus only decides which image it carries.
            If Me.R_RoomStatus = eRoomStatus.Vacant Or Me.R_RoomStatus = eRoomStatus.Occupied Or Me.R_RoomStatus = eRoomStatus.House_Use Then
                pnlDirty.Visible = True
                llDirty = True
            End If

            pnlInspected.Visible = False

            ' This reads llDirty, so the dirty check above must run first. Inspection
            ' shows only on a clean room whose status is not None.
            If (Me.R_RoomStatus = eRoomStatus.Vacant Or Me.R_RoomStatus = eRoomStatus.Occupied Or Me.R_RoomStatus = eRoomStatus.House_Use) _
                And llDirty = True And Me.R_DirtyStatus = eDirtyStatus.Clean And Me.R_InspectedStatus <> eInspectedStatus.None Then

                pnlInspected.Visible = True
                llInspected = True
            End If

            ' Warning shows only for Occupied with No_Luggage or Sleep_Out. For example, a Vacant
            ' room flagged Sleep_Out shows nothing.
            pnlNoLuggageOrOut.Visible = False
            If Me.R_RoomStatus = eRoomStatus.Occupied And Me.R_WarningStatus <> eWarningStatus.Normal Then
                pnlNoLuggageOrOut.Visible = True
                llWarning = True
            End If

            ' Allowed for every status reaching this branch except Out_Of_Inventory. Maintenance
            ' has already been excluded above.
            pnlExpectedArrival.Visible = False
            If Me.R_IsExpectedArrival = True _
                And (Me.R_RoomStatus = eRoomStatus.Vacant Or Me.R_RoomStatus = eRoomStatus.Check_Out Or Me.R_RoomStatus = eRoomStatus.House_Use Or Me.R_RoomStatus = eRoomStatus.Occupied _
                Or Me.R_RoomStatus = eRoomStatus.Blocked) Then

                pnlExpectedArrival.Visible = True
                llExpectedArrival = True
            End If


            ' Due Out and Extra Bed apply only to rooms with a guest or house-use occupant.
            pnlDueOut.Visible = False
            If Me.R_IsDueOut = True And (Me.R_RoomStatus = eRoomStatus.Occupied Or Me.R_RoomStatus = eRoomStatus.House_Use) Then
                pnlDueOut.Visible = True
                llDueOut = True
            End If


            ' Uses the same status set as Expected Arrival. Out_Of_Inventory suppresses it.
            pnlDiscrepancy.Visible = False
            If Me.R_IsDiscrepancy = True And (Me.R_RoomStatus = eRoomStatus.Vacant Or Me.R_RoomStatus = eRoomStatus.Check_Out Or Me.R_RoomStatus = eRoomStatus.House_Use Or Me.R_RoomStatus = eRoomStatus.Occupied _
                Or Me.R_RoomStatus = eRoomStatus.Blocked) Then

                pnlDiscrepancy.Visible = True
                llDiscrepancy = True
            End If

            pnlExtraBed.Visible = False
            If Me.R_IsExtraBed = True And (Me.R_RoomStatus = eRoomStatus.Occupied Or Me.R_RoomStatus = eRoomStatus.House_Use) Then
                pnlExtraBed.Visible = True
                llExtraBed = True
            End If

            ' The tooltip lines are taken from the visibility decided above, in this fixed
            ' order. The local flags are used because Visible reads back False while any parent
            ' control is hidden.
            If llDirty = True Then
                _ToolTip &= vbCrLf & "* " & Me.R_DirtyStatus.ToString().Trim()
            End If
            If llInspected = True Then
                _ToolTip &= vbCrLf & "* " & Me.R_InspectedStatus.ToString().Trim()
            End If
            If llWarning = True Then
                _ToolTip &= vbCrLf & "* " & Me.R_WarningStatus.ToString().Trim()
            End If
            If llExtraBed = True And Me.R_IsExtraBed = True Then
                _ToolTip &= vbCrLf & "* Extra Bed"
            End If
            If llExpectedArrival = True And Me.R_IsExpectedArrival = True Then
                _ToolTip &= vbCrLf & "* Expected Arrival"
            End If
            If llDueOut = True And Me.R_IsDueOut = True Then
                _ToolTip &= vbCrLf & "* Due Out"
            End If
            If llDiscrepancy = True And Me.R_IsDiscrepancy = True Then
                _ToolTip &= vbCrLf & "* Discrepancy"
            End If
        Else
            ' The Maintenance case hides every status-dependent icon, so the tooltip keeps only
            ' the status line plus the three independent lines added below.
            pnlDirty.Visible = False
            pnlInspected.Visible = False
            pnlNoLuggageOrOut.Visible = False
            pnlExpectedArrival.Visible = False
            pnlDueOut.Visible = False
            pnlDiscrepancy.Visible = False
            pnlExtraBed.Visible = False
        End If

        ' These three icons ignore room status entirely, so they also appear on Maintenance rooms.
        pnlSmoking.Visible = False
        If Me.R_SmokingStatus <> eSmokingStatus.None Then
            pnlSmoking.Visible = True
            llSmoking = True
        End If

        pnlConnecting.Visible = False
        If Me.R_IsConnecting = True Then
            pnlConnecting.Visible = True
            llConnecting = True
        End If

        pnlDisability.Visible = False
        If Me.R_IsDisability = True Then
            pnlDisability.Visible = True
            llDisability = True
        End If

        ' Added after the status-dependent lines, so these lines always come last in the tooltip.
        If llSmoking = True Then
            _ToolTip &= vbCrLf & "* " & Me.R_SmokingStatus.ToString().Trim()
        End If
        If llConnecting = True Then
            _ToolTip &= vbCrLf & "* Connecting Room"
        End If
        If llDisability = True Then
            _ToolTip &= vbCrLf & "* Disability Room"
        End If

    End Sub

    ''' <summary>
    ''' The setter swaps the dirty icon's image and then re-runs CheckVisibility. Under a Clean room
    ''' with a non-None inspection status, that run also reveals the inspection icon.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_DirtyStatus As eDirtyStatus
        Get
            Return _DirtyStatus
        End Get
        Set(value As eDirtyStatus)
            _DirtyStatus = value

            ' Only the two enum members map to an image. Any other value leaves the previous
            ' image.
            Select Case value
                Case eDirtyStatus.Clean
                    pnlDirty.BackgroundImage = My.Resources.RmSta_Clean
                Case eDirtyStatus.Dirty
                    pnlDirty.BackgroundImage = My.Resources.RmSta_Dirty
            End Select

            CheckVisibility()
        End Set
    End Property

    ''' <summary>
    ''' None has no image case. The previous image stays, but CheckVisibility hides the panel, so it
    ''' is never seen.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_InspectedStatus As eInspectedStatus
        Get
            Return _InspectedStatus
        End Get
        Set(value As eInspectedStatus)
            _InspectedStatus = value

            Select Case value
                Case eInspectedStatus.Inspected
                    pnlInspected.BackgroundImage = My.Resources.RmSta_Inspected
                Case eInspectedStatus.Not_Inspected
                    pnlInspected.BackgroundImage = My.Resources.RmSta_NotInspected
            End Select

            CheckVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Normal keeps the old image and relies on CheckVisibility hiding the panel.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_WarningStatus As eWarningStatus
        Get
            Return _WarningStatus
        End Get
        Set(value As eWarningStatus)
            _WarningStatus = value

            Select Case value
                Case eWarningStatus.No_Luggage
                    pnlNoLuggageOrOut.BackgroundImage = My.Resources.RmSta_NoLuggage
                Case eWarningStatus.Sleep_Out
                    pnlNoLuggageOrOut.BackgroundImage = My.Resources.RmSta_SleepOut
            End Select

            CheckVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Smoking and Non_Smoking each show their own image. None keeps the old one and hides the
    ''' panel.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_SmokingStatus As eSmokingStatus
        Get
            Return _SmokingStatus
        End Get
        Set(value As eSmokingStatus)
            _SmokingStatus = value

            Select Case value
                Case eSmokingStatus.Smoking
                    pnlSmoking.BackgroundImage = My.Resources.RmSta_Smoking
                Case eSmokingStatus.Non_Smoking
                    pnlSmoking.BackgroundImage = My.Resources.RmSta_NonSmoking
            End Select

            CheckVisibility()
        End Set
    End Property

    ''' <summary>
    ''' Each boolean flag setter only stores the value and re-runs CheckVisibility. Whether the icon
    ''' really appears still depends on the room status rules there.
    ''' </summary>
    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsExpectedArrival As Boolean
        Get
            Return _isExpectedArrival
        End Get
        Set(value As Boolean)
            _isExpectedArrival = value

            CheckVisibility()
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsDueOut As Boolean
        Get
            Return _IsDueOut
        End Get
        Set(value As Boolean)
            _IsDueOut = value

            CheckVisibility()
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsDiscrepancy As Boolean
        Get
            Return _IsDiscrepancy
        End Get
        Set(value As Boolean)
            _IsDiscrepancy = value

            CheckVisibility()
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsExtraBed As Boolean
        Get
            Return _IsExtraBed
        End Get
        Set(value As Boolean)
            _IsExtraBed = value

            CheckVisibility()
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsConnecting As Boolean
        Get
            Return _IsConnecting
        End Get
        Set(value As Boolean)
            _IsConnecting = value

            CheckVisibility()
        End Set
    End Property

    <System.ComponentModel.Category("Sollania")> _
    Public Property R_IsDisability As Boolean
        Get
            Return _IsDisability
        End Get
        Set(value As Boolean)
            _IsDisability = value

            CheckVisibility()
        End Set
    End Property

#End Region

#Region "OverrideProperty"
    ''' <summary>
    ''' The getter returns the base value, but the setter always applies the width and height fields
    ''' in place of the value passed. Designer or caller assignments therefore cannot lower or raise
    ''' the minimum chosen by R_RoomStatusDirection.
    ''' </summary>
    Public Overrides Property MinimumSize() As System.Drawing.Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.MinimumSize = New Size(_MinSizeWidth, _MinSizeHeight)
        End Set
    End Property
#End Region

#Region "Event"

    ''' <summary>
    ''' The transparent panel covers the child controls. Each handler here re-raises the panel's
    ''' mouse event through the base On* method, so subscribers to this control see the click. The
    ''' event arguments, including coordinates, are passed on unchanged.
    ''' </summary>
    Private Sub R_TransparentPanel1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles R_TransparentPanel1.MouseClick
        MyBase.OnMouseClick(e)
    End Sub

    Private Sub R_TransparentPanel1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles R_TransparentPanel1.MouseDown
        MyBase.OnMouseDown(e)
    End Sub

    Private Sub R_TransparentPanel1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles R_TransparentPanel1.MouseMove
        MyBase.OnMouseMove(e)
    End Sub

    Private Sub R_TransparentPanel1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles R_TransparentPanel1.MouseUp
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' Hover and leave are forwarded too, so hover-driven behaviour, such as reading R_ToolTip, can
    ''' be attached to the control rather than to the inner panel.
    ''' </summary>
    Private Sub R_TransparentPanel1_MouseHover(sender As Object, e As System.EventArgs) Handles R_TransparentPanel1.MouseHover
        MyBase.OnMouseHover(e)
    End Sub

    Private Sub R_TransparentPanel1_MouseLeave(sender As Object, e As System.EventArgs) Handles R_TransparentPanel1.MouseLeave
        MyBase.OnMouseLeave(e)
    End Sub

#End Region

End Class
