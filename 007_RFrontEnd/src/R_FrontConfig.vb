' Picks which configured service URL entry a service name should use, from the R_ServiceUrlSection
' block of the application configuration. R_GetURLConfigName loads that section through
' R_GetServiceUlrSection and tries an exact service entry, then the name before its first dot,
' then a module entry on its first two characters. If none of these match, it falls back to
' R_DefaultServiceUrl. Both functions hand caught errors to an R_Exception and call
' ThrowExceptionIfErrors only after the Try block.
Imports R_Common

Public Class R_FrontConfig
    Public Shared Function R_GetServiceUlrSection() As R_ServiceUrlSection
        Dim loEx As New R_Exception
        Dim loServiceUrlSection As R_ServiceUrlSection = Nothing

        Try
            Dim loObject As Object = Configuration.ConfigurationManager.GetSection("R_ServiceUrlSection")
            ' GetSection gives Nothing when the section is not declared, so the result is Nothing
            ' without an error; a section of another type fails the DirectCast and is caught.
            loServiceUrlSection = DirectCast(loObject, R_ServiceUrlSection)
        Catch ex As Exception
            loServiceUrlSection = Nothing
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loServiceUrlSection
    End Function

    Public Shared Function R_GetURLConfigName(pcServiceName As String) As String
        Dim loEx As New R_Exception
        Dim loServiceUrlSection As R_ServiceUrlSection
        Dim loServiceUrlException As R_ServiceUrlExceptionCollection
        Dim llocServiceUrlException As R_ServiceUrlException
        Dim lcResult As String = ""

        llocServiceUrlException = Nothing
        Try
            'Get Section
            loServiceUrlSection = R_GetServiceUlrSection()

            ' Each Exit Try below skips the default assignment. Example:
            ' "AB123Service.svc/GetData" tries "AB123Service.svc", then "AB123Service", then
            ' module "AB".
            If Not loServiceUrlSection Is Nothing Then
                loServiceUrlException = loServiceUrlSection.R_ServiceUrlExceptionConfigs

                'Spesific for service
                Dim lcServiceName As String = pcServiceName.Split("/"c)(0)
                'Check .svc
                llocServiceUrlException = loServiceUrlException(lcServiceName)
                If llocServiceUrlException IsNot Nothing Then
                    lcResult = llocServiceUrlException.ServiceUrlConfigName.Trim
                    Exit Try
                End If

                'Check .svc
                lcServiceName = pcServiceName.Split("."c)(0)
                llocServiceUrlException = loServiceUrlException(lcServiceName)
                If llocServiceUrlException IsNot Nothing Then
                    lcResult = llocServiceUrlException.ServiceUrlConfigName.Trim
                    Exit Try
                End If

                Dim loServiceUrlMap As R_ServiceUrlMapCollection
                Dim llocServiceUrlMap As R_ServiceUrlMap

                loServiceUrlMap = loServiceUrlSection.R_ServiceUrlMapConfigs

                ' A name part shorter than two characters makes Substring throw; the error is
                ' caught and lcResult stays empty.
                lcServiceName = lcServiceName.Substring(0, 2)
                llocServiceUrlMap = loServiceUrlMap(lcServiceName)
                If llocServiceUrlMap IsNot Nothing Then
                    lcResult = llocServiceUrlMap.ServiceUrlConfigName.Trim
                    Exit Try
                End If
            End If

            ' Reached when no section exists or no entry matched, so a missing section still
            ' yields this name.
            lcResult = "R_DefaultServiceUrl"
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return lcResult
    End Function

End Class
