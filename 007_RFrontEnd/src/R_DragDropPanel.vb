''' <summary>
''' The grip panel of a golf flight (R_GolfFlight): a plain panel the flight drags from and drops onto.
''' </summary>
Public Class R_DragDropPanel
    Inherits Panel
End Class
