''' <summary>
''' The mode in which an entity is saved.
''' </summary>
Public Enum eCRUDMode
    AddMode
    EditMode
End Enum
