''' <summary>
''' Holds shared golf reservation state: flights picked for blocking and unblocking, the selected
''' cell flights, one selected slot flight, the display mode, and agents each with an id, name and
''' color. The state is exposed only through private implementations of R_IGlobalGolfVariable, so
''' callers reach it through that interface. The parameterless constructor is private, and the
''' public one stores the new instance on the given R_GolfReservation's _GlobalGolfVariable field,
''' so each instance is created tied to a control.
''' </summary>
Public Class R_AgentDTO
    Public AgentId As String
    Public AgentName As String
    Public Color As System.Drawing.Color
End Class

Public Class R_GlobalGolfVariable
    Implements R_FrontEnd.R_IGlobalGolfVariable

    ''' <summary>
    ''' The lists are created here and the read-only properties hand out these same instances, so
    ''' users add and remove items in place rather than replacing the list.
    ''' </summary>
    Private _BlockSelectedGolfFlights As New List(Of R_GolfFlight)
    Private _UnBlockSelectedGolfFlights As New List(Of R_GolfFlight)
    Private _Agents As New List(Of R_AgentDTO)
    Private _DisplayMode As R_GolfReservation.eDisplayMode
    Private _SelectedSlotFlight As R_GolfFlight
    Private _SelectedCellFlights As New List(Of R_GolfFlight)

    Private ReadOnly Property R_BlockSelectedGolfFlights As List(Of R_GolfFlight) Implements R_IGlobalGolfVariable.R_BlockSelectedGolfFlights
        Get
            Return _BlockSelectedGolfFlights
        End Get
    End Property

    Private ReadOnly Property R_UnBlockSelectedGolfFlights As List(Of R_GolfFlight) Implements R_IGlobalGolfVariable.R_UnBlockSelectedGolfFlights
        Get
            Return _UnBlockSelectedGolfFlights
        End Get
    End Property

    Private ReadOnly Property R_Agents As List(Of R_AgentDTO) Implements R_IGlobalGolfVariable.R_Agents
        Get
            Return _Agents
        End Get
    End Property
    Private Property R_DisplayMode As R_GolfReservation.eDisplayMode Implements R_IGlobalGolfVariable.R_DisplayMode
        Get
            Return _DisplayMode
        End Get
        Set(value As R_GolfReservation.eDisplayMode)
            _DisplayMode = value
        End Set
    End Property

    Private Property R_SelectedSlotFlight As R_GolfFlight Implements R_IGlobalGolfVariable.R_SelectedSlotFlight
        Get
            Return _SelectedSlotFlight
        End Get
        Set(value As R_GolfFlight)
            _SelectedSlotFlight = value
        End Set
    End Property

    Private ReadOnly Property R_SelectedCellFlights As List(Of R_GolfFlight) Implements R_IGlobalGolfVariable.R_SelectedCellFlights
        Get
            Return _SelectedCellFlights
        End Get
    End Property

    ''' <summary>
    ''' Private, so an instance cannot be made without a control to register with.
    ''' </summary>
    Private Sub New()

    End Sub
    Public Sub New(poControl As R_GolfReservation)
        ' From here the control holds this instance as its shared golf state.
        poControl._GlobalGolfVariable = Me
    End Sub
End Class
