''' <summary>
''' Declares an empty class with no members.
''' </summary>
Public Class R_Process
End Class
