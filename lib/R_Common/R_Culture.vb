Imports System.Globalization

''' <summary>
''' The culture of each eCulture.
''' </summary>
Public NotInheritable Class R_Culture

    Private Sub New()
    End Sub

    ''' <summary>The culture of the language: en-US, id-ID or ja-JP.</summary>
    Public Shared Function R_GetCulture(ByVal peCulture As eCulture) As CultureInfo
        Select Case peCulture
            Case eCulture.Indonesia
                Return New CultureInfo("id-ID")
            Case eCulture.Japan
                Return New CultureInfo("ja-JP")
            Case Else
                Return New CultureInfo("en-US")
        End Select
    End Function

    ''' <summary>The two-letter language id of the culture: en, id or ja.</summary>
    Public Shared Function R_GetCultureId(ByVal peCulture As eCulture) As String
        Return R_GetCulture(peCulture).TwoLetterISOLanguageName
    End Function

End Class
