''' <summary>
''' Pairs a user ID with a token ID as parameters for one update.
''' </summary>
Public Class UpdateUserAddInfoPar
    Public Property CUSER_ID As String
    Public Property CTOKEN_ID As String
End Class
