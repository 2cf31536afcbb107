''' <summary>
''' Grid column contract with separate enable flags for ADD and EDIT.
''' </summary>
Friend Interface R_IEnableGridViewColumn
    Property R_EnableADD As Boolean
    Property R_EnableEDIT As Boolean
End Interface
