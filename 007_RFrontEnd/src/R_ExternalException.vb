Imports R_Common
Imports R_Utility = R_Common.R_Utility

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Public Class R_ExternalException
    ''' <summary>
    ''' Codes are lowercased before lookup, so the resource keys must be lowercase.
    ''' </summary>
    Public Const EFC001 As String = "EFC001" '<UI GLOBALVAR MAIN> Set_ClientContext - CultureUI should not NULL
    Public Const EFC002 As String = "EFC002" '<UI GLOBALVAR MAIN> IS_VALID_LICENSE - Error while checking for current number of session
    Public Const EFC003 As String = "EFC003" '<UI GLOBALVAR MAIN> REG_UNIQSESS_AND_KEEPALIV - Error while registering the unique session ID and have sent keep alive event to server
    Public Const EFC004 As String = "EFC004" '<UI GLOBALVAR MAIN> Set_CrystalKey - Crystal Key should not NULL
    Public Const EFC005 As String = "EFC005" '<UI GLOBALVAR MAIN> SET_ComputerId - Failed while getting computer Id

    ''' <summary>
    ''' Builds an R_Error whose text comes from the LanreNixResources resources for the current UI
    ''' culture, while a detail code is looked up against this class's type instead. Missing text
    ''' becomes "N/A". Any exception returns the code as given, not lowercased, with "N/A".
    ''' </summary>
    Friend Shared Function R_GetClassError(pcClassErrNo As String, Optional pcClassErrDtNo As String = "", Optional pcPrefix As String = "", Optional pcSufix As String = "") As R_Error
        Dim lcErrNo As String
        Dim lcErrDesc As String

        Dim lcContext As String = "LanreNix"

        Try
            lcErrNo = pcClassErrNo.ToLower

            lcErrDesc = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), lcErrNo, Threading.Thread.CurrentThread.CurrentUICulture, lcContext)
            If String.IsNullOrEmpty(lcErrDesc) Then lcErrDesc = "N/A"

            ' Prefix and suffix are always joined with spaces, e.g. empty ones turn "msg" into "
            ' msg ".
            lcErrDesc = pcPrefix.Trim & " " & lcErrDesc & " " & pcSufix.Trim

            R_GetClassError = New R_Error(lcErrNo, lcErrDesc)

            If Not String.IsNullOrEmpty(pcClassErrDtNo) Then
                lcErrNo = pcClassErrDtNo.ToLower

                lcErrDesc = R_Utility.R_GetMessage(GetType(R_ExternalException), lcErrNo, Threading.Thread.CurrentThread.CurrentUICulture, lcContext)
                If String.IsNullOrEmpty(lcErrDesc) Then lcErrDesc = "N/A"

                R_GetClassError.ErrorDetails.Add(New R_ErrorDetail(lcErrNo, lcErrDesc))
            End If

        Catch ex As Exception
            lcErrDesc = "Exception Error: " & ex.Message
            R_GetClassError = New R_Error(pcClassErrNo, "N/A")
        End Try
    End Function
End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
