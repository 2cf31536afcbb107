' Grants a license to every component that asks, and switches the shared utility into design
' behaviour when the request comes from the designer.
Imports System.ComponentModel
Imports R_Common

Public Class R_LicenseProvider
    Inherits LicenseProvider

    Public Overrides Function GetLicense(context As System.ComponentModel.LicenseContext, type As System.Type, instance As Object, allowExceptions As Boolean) As System.ComponentModel.License

        Try
            ' Both branches return a new license; only design-time requests also call
            ' _GetProperBehavior(True). On an error, a message box is shown and Nothing is
            ' returned.
            If context.UsageMode = LicenseUsageMode.Designtime Then
                'set design mode
                R_Utility._GetProperBehavior(True)

                Return R_License.CreateLicense()
            Else
                Return R_License.CreateLicense()

            End If
        Catch ex As Exception
            MsgBox(ex.Message.Trim)
        End Try

        Return Nothing
    End Function
End Class
