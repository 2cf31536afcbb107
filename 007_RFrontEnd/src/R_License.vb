' Provides the license object that R_LicenseProvider hands out. It carries a fixed key and has a
' private constructor, so instances come only from CreateLicense.
Imports System.ComponentModel
Public Class R_License
    Inherits License

    Private Sub New()
        Try

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides Sub Dispose()
    End Sub

    Friend Shared Function CreateLicense() As R_License
        Try
            Return New R_License()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Overrides ReadOnly Property LicenseKey() As String
        Get
            Return "LICENSE"
        End Get
    End Property

End Class
