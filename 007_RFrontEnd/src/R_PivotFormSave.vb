' Option Compare Text makes string comparisons such as the "INITIALIZE" check case-insensitive.
' This popup saves a pivot template: R_Init_From_Master takes the caller's R_PivotFormPar, reads
' the R_InitPivot app setting and sets up the controls. rrbSaveAs_Click then builds an R_PivotPar
' from the stored pivot data and the entered name, sends it to the pivot service and passes the
' saved entity back to the owner form before closing. When the setting is on, the form saves an
' initial template instead of adding a named one.
Option Compare Text
Imports R_Common
Imports System.ServiceModel
Imports System.Configuration

''' <summary>
''' The caller passes this parameter bag to the popup when it opens.
''' </summary>
Public Class R_PivotFormPar
    Public Property CCOMPANY_ID As String
    Public Property CCURRENT_USER As String
    Public Property CPROGRAM_ID As String
    Public Property LCURRENT_USER_BROADCAST As Boolean
    Public Property OPIVOT_PAR As R_PivotPar
End Class
Public Class R_PivotFormSave
    Private gcCompanyId As String = ""
    Private gcCurrentUser As String = ""
    Private gcProgramId As String = ""
    Private glCurrentUserBroadcast As Boolean = False
    ''' <summary>
    ''' This is True only when the R_InitPivot app setting equals "INITIALIZE".
    ''' </summary>
    Private glInitPivot As Boolean = False
    Private goPivotPar As R_PivotPar
    Private Const C_ServiceName As String = "Helper/R_PivotService.svc"
    ''' <summary>
    ''' The owner form must be an R_FormBase so it can receive the Cancel result.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        CType(Me.FindForm().Owner, R_FormBase).R_SetPopUpResult(DialogResult.Cancel)
        Me.FindForm().Close()
    End Sub
    Private Sub R_PivotFormSave_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        Try
            Me.R_RadLabel1.Text = GetResources("SaveAs")

            Me.rrccbBroadcast.Text = GetResources("BroadcastTemplate")
            Me.rrbSaveAs.Text = GetResources("Save")
            Me.btnCancel.Text = GetResources("Cancel")
            ' If the setting is missing or the lookup fails, the Catch leaves the form in normal
            ' add mode.
            glInitPivot = IIf(ConfigurationManager.AppSettings("R_InitPivot").Trim() = "INITIALIZE", True, False)
        Catch ex As Exception
            glInitPivot = False
        End Try
        Dim loParam As R_PivotFormPar
        loParam = CType(poParameter, R_PivotFormPar)

        ' The parameter values are not checked for Nothing; a null value here throws outside the
        ' Try.
        gcCompanyId = loParam.CCOMPANY_ID.ToString().Trim()
        gcCurrentUser = loParam.CCURRENT_USER.ToString().Trim()
        gcProgramId = loParam.CPROGRAM_ID.ToString().Trim()
        glCurrentUserBroadcast = loParam.LCURRENT_USER_BROADCAST
        goPivotPar = loParam.OPIVOT_PAR
        loParam = Nothing

        ' In initial mode the name and broadcast controls are locked. Otherwise broadcasting
        ' starts unchecked and can be turned on only if the caller allows it.
        If glInitPivot Then
            Me.rrtbSaveAs.Enabled = False
            Me.rrccbBroadcast.Enabled = False
        Else
            Me.rrccbBroadcast.Checked = False
            Me.rrccbBroadcast.Enabled = glCurrentUserBroadcast
        End If

    End Sub
    Private Sub rrbSaveAs_Click(sender As Object, e As EventArgs) Handles rrbSaveAs.Click

        Dim loEx As New R_Exception()
        Dim loClient As R_PivotServiceClient
        loClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_PivotService, R_PivotServiceClient)(e_ServiceClientType.RegularService, C_ServiceName)
        Try
            ' A template name is required only in add mode.
            If Not glInitPivot Then
                If String.IsNullOrWhiteSpace(Me.rrtbSaveAs.Text) Then
                    R_RadMessageBox.Show(GetResources("_InputTemplateName"), GetResources("_PivotTemplateSaveAs"), MessageBoxButtons.OK)
                    Exit Sub
                End If
            End If

            Dim loResult As R_PivotPar
            loResult = New R_PivotPar()
            ' Company, user and program come from the pivot data passed in, not from the gc
            ' fields, and the pivot's user is also recorded as the creator.
            loResult.CCOMPANY_ID = goPivotPar.CCOMPANY_ID.ToString().Trim()
            loResult.CUSER_ID = goPivotPar.CUSER_ID.ToString().Trim()
            loResult.CPROGRAM_ID = goPivotPar.CPROGRAM_ID.ToString().Trim()

            loResult.CTEMPLATE_ID = Me.rrtbSaveAs.Text.ToString().Trim()
            loResult.LTEMPLATE_BROADCAST = Me.rrccbBroadcast.Checked
            loResult.OTEMPLATE_DATA = goPivotPar.OTEMPLATE_DATA
            loResult.CBY = goPivotPar.CUSER_ID.ToString().Trim()

            ' The mode string sent to the service follows glInitPivot: "INITPIVOT" for initial
            ' templates, otherwise "ADD".
            loClient.Svc_R_SavePivotTemplate(loResult, IIf(glInitPivot, "INITPIVOT", "ADD"))
            ' The entity is handed to the owner before the OK result is set and the form is
            ' closed.
            CType(Me.FindForm().Owner, R_FormBase).R_SetPopUpEntityResult(R_Utility.Clone(loResult))

            CType(Me.FindForm().Owner, R_FormBase).R_SetPopUpResult(DialogResult.OK)
            R_RadMessageBox.Show(GetResources("_TemplateSaved"), "Info", MessageBoxButtons.OK)
            Me.FindForm().Close()
        Catch ex As FaultException(Of R_Common.R_ServiceExceptions)
            Dim loServiceException As FaultException(Of R_Common.R_ServiceExceptions)
            loServiceException = ex
            loEx.ErrorList.AddRange(loServiceException.Detail.Exceptions)

        Catch ex As FaultException
            Dim loServiceException As FaultException
            loServiceException = ex
            loEx.Add(loServiceException)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            Try
                ' A faulted channel is aborted rather than closed, and a failing Close falls back
                ' to Abort, so the client is always released.
                If loClient.State = CommunicationState.Faulted Then loClient.Abort() Else loClient.Close()
            Catch
                loClient.Abort()
            End Try
        End Try

        ' Errors are shown only after the client has been released, and the form stays open so the
        ' user can retry.
        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub
    Private Function GetResources(ByVal pcResID As String) As String
        Return R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), pcResID, Nothing, "R_FrontEnd_msgrsc")
    End Function
End Class
