''' <summary>
''' A class the application server runs by name for an uploaded batch.
''' </summary>
Public Interface R_IBatchProcess
    Sub R_BatchProcess(ByVal poBatchProcessPar As R_BatchProcessPar)
End Interface
