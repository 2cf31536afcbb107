''' <summary>
''' Contract exposing one settable string property, R_UDT.
''' </summary>
Friend Interface R_IUserDefineType
    Property R_UDT As String
End Interface
