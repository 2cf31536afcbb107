''' <summary>
''' Golf reservation state: read-only lists of flights to block, flights to unblock, agents and
''' selected cell flights, plus a settable display mode and selected slot flight.
''' </summary>
Friend Interface R_IGlobalGolfVariable

    ReadOnly Property R_BlockSelectedGolfFlights As List(Of R_GolfFlight)
    ReadOnly Property R_UnBlockSelectedGolfFlights As List(Of R_GolfFlight)
    ReadOnly Property R_Agents As List(Of R_AgentDTO)

    Property R_DisplayMode As R_GolfReservation.eDisplayMode
    Property R_SelectedSlotFlight As R_GolfFlight
    ReadOnly Property R_SelectedCellFlights As List(Of R_GolfFlight)

End Interface
