''' <summary>
''' Grid settings: type (0 to 3), filter (Basic or Excel), mode (None is -1) and status codes 0 to
''' 6.
''' </summary>
Public Enum R_eGridType
    BatchUpdating = 0
    Navigator
    Original
    Detail
End Enum
Public Enum R_eGridFilter
    Basic = 0
    Excel = 1
End Enum
Public Enum R_eGridMode
    None = -1
    Normal = 0
    Add = 1
    Edit = 2
End Enum
Public Enum R_eGridStatus
    Init = 0
    Add = 1
    Edit = 2
    Delete = 3
    Save = 4
    Cancel = 5
    Normal = 6
End Enum
