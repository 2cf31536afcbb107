''' <summary>
''' What a conductor (R_Conductor, R_ConductorGrid) offers its parent and child conductors and the grid:
''' the child collection, access letters, group-box notification and the current data.
''' </summary>
Public Interface R_IConductor
    Sub R_AddConductorChildCollection(ByVal poConductor As R_IConductor)
    Sub R_SetMeAccess(ByVal pcAccess As String)
    Sub R_SetChildAccess(Optional ByVal pcAccess As String = "")
    Sub R_SetMeAndChildAccess(ByVal pcAccess As String)
    Sub R_SetButtonDataControlHasAccess()
    Sub R_NotifyMeAndChildGroupBox(ByVal poSenderConductor As R_IConductor, ByVal pcStatus As String)
    Sub R_SetAccessButton(ByVal pcAccess As String)
    Sub _SetActivePredefined(ByVal plEnable As Boolean)
    Function R_CloneCurrentData() As Object
    Function R_GetCurrentData() As Object
End Interface
