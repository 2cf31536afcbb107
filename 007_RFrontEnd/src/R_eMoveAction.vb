''' <summary>
''' Whether a move came from the mover or from drag and drop.
''' </summary>
Public Enum R_eMoveAction
    ByMover
    ByDragDrop
End Enum
