''' <summary>
''' Form access contract: _SetAccess takes an access string, and R_AccessDetail holds detail text.
''' </summary>
Public Interface R_IFormAccess
    Sub _SetAccess(ByVal pcAccess As String)
    Property R_AccessDetail As String
End Interface
