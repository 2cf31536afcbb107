''' <summary>
''' Binds a list of R_Error items to the error binding source and sets the Close button caption from
''' the front-end message resources. Any other parameter type leaves the binding source unset.
''' </summary>
Public Class R_ErrorForm

#Region "Form Method"
    Private Sub R_ErrorForm_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        If poParameter IsNot Nothing AndAlso TypeOf poParameter Is List(Of R_Common.R_Error) Then
            bsErrorHeader.DataSource = poParameter
        End If

        btnClose.Text = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class),
                                                        "_Close",
                                                        Nothing, _
                                                        "R_FrontEnd_msgrsc")
    End Sub
#End Region

End Class
