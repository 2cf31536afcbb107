''' <summary>
''' Links an implementer to an R_Conductor and an R_ConductorGrid, with ADD, EDIT, OTHER and HASDATA
''' flags.
''' </summary>
Friend Interface R_IEnableConductor
    Property R_ConductorSource As R_Conductor
    Property R_ConductorGridSource As R_ConductorGrid

    Property R_EnableADD As Boolean
    Property R_EnableEDIT As Boolean
    Property R_EnableOTHER As Boolean
    Property R_EnableHASDATA As Boolean

End Interface
