''' <summary>
''' List view drag-drop behaviour: Move (0) or Swap (1) items.
''' </summary>
Public Enum R_eListViewDragDropMode
    Move
    Swap
End Enum
