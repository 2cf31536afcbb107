''' <summary>
''' Contract exposing one settable string property, R_ResourceIdMenu.
''' </summary>
Friend Interface R_IResourceLanguageMenu
    Property R_ResourceIdMenu As String
End Interface
