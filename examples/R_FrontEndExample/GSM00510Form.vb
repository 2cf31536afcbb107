Imports System.ComponentModel
Imports R_Common
Imports R_FrontEnd
Imports GSM00500Common
Imports GSM00500Back
Imports Telerik.WinControls.UI

''' <summary>
''' Members of one department (program GSM00510, opened from the departments screen): an inline grid on an
''' R_ConductorGrid whose service handlers call GSM00510Cls of 001 (add a member on the new row, delete the selected
''' one), and a batch upload that replaces the members by a list of user ids through R_ProcessAndUploadClient on the
''' application server (class GSM00500Back.GSM00510Cls), its progress in a bar and a label.
''' </summary>
Public Class GSM00510Form
    Inherits R_FormBase

    ''' <summary>
    ''' One GSM00510Cls serves the list, save and delete handlers for the form's whole life.
    ''' </summary>
    Private ReadOnly _oCls As New GSM00510Cls
    ''' <summary>
    ''' This is set only in R_Init_From_Master. Every grid handler and the upload read its
    ''' CPROPERTY_ID and cDeptCode, so the form must be opened with a department before anything
    ''' else runs.
    ''' </summary>
    Private _oDept As GSM00500DTO
    ''' <summary>
    ''' WithEvents lets the ProcessComplete and ProcessError handlers attach. A new client is
    ''' assigned on each upload click.
    ''' </summary>
    Private WithEvents _oUpload As R_ProcessAndUploadClient

#Region "Controls"
    Friend WithEvents bsMembers As New BindingSource With {.DataSource = GetType(GSM00510DTO)}
    Friend WithEvents cgMembers As New R_ConductorGrid With {.R_IsHeader = True}
    ''' <summary>
    ''' Rows can be added or deleted but not edited, which is why the save handler always passes
    ''' AddMode.
    ''' </summary>
    Friend WithEvents gridMembers As New R_RadGridView With {.Name = "gridMembers", .R_GridType = R_eGridType.Original, .AutoGenerateColumns = False, .Bounds = New Rectangle(10, 10, 360, 300),
        .AllowAddNewRow = True, .AllowEditRow = False, .AllowDeleteRow = True}
    ''' <summary>
    ''' The default text shows the expected input: user ids separated by commas.
    ''' </summary>
    Friend WithEvents txtUpload As New R_RadTextBox With {.Name = "txtUpload", .Text = "U01,U02,U03", .Bounds = New Rectangle(390, 10, 200, 22)}
    Friend WithEvents btnUpload As New R_RadButton With {.Name = "btnUpload", .Text = "Upload members", .Bounds = New Rectangle(600, 8, 130, 26)}
    Friend WithEvents barUpload As New R_RadProgressBar With {.Name = "barUpload", .Bounds = New Rectangle(390, 44, 340, 22)}
    Friend WithEvents lblUpload As New R_RadLabel With {.Name = "lblUpload", .Location = New Point(390, 74)}

    Public Sub New()
        ' The cast is needed because BeginInit belongs to ISupportInitialize. Both controls stay
        ' in init until their setup is complete.
        CType(cgMembers, ISupportInitialize).BeginInit()
        gridMembers.BeginInit()
        Name = "GSM00510"
        Text = "Members"
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(760, 330)
        gridMembers.R_ConductorGridSource = cgMembers
        gridMembers.DataSource = bsMembers
        ' Only cUserId can be typed on the new row. The user's name comes from the list when the
        ' grid is refreshed.
        gridMembers.Columns.AddRange(R_TextColumn("cUserId", "User", True), R_TextColumn("cUserName", "Name", False))
        Controls.AddRange({gridMembers, txtUpload, btnUpload, barUpload, lblUpload})
        gridMembers.EndInit()
        CType(cgMembers, ISupportInitialize).EndInit()
    End Sub
#End Region

#Region "Form"
    ''' <summary>Opened with the department whose members it shows.</summary>
    Private Sub GSM00510Form_R_Init_From_Master(poParameter As Object) Handles Me.R_Init_From_Master
        ' poParameter must be a GSM00500DTO, since its members are read straight away.
        _oDept = poParameter
        Text = "Members of " & _oDept.cDeptName
        ' The upload button is enabled only when the access string contains "U".
        btnUpload.Enabled = R_Access.Contains("U")
        gridMembers.R_RefreshGrid(_oDept)
    End Sub

    Private Sub GSM00510Form_R_LockUnlock(peLockUnlock As R_eLockUnlock, poEntity As Object, ByRef plSuccessLockUnlock As Boolean) Handles Me.R_LockUnlock
        ' For a member the lock key is property, department and user joined by "|". For example,
        ' C01, D01 and U02 give "C01|D01|U02" on table GSM00510DTO.
        plSuccessLockUnlock = R_LockUnlockRecord(peLockUnlock, poEntity)
    End Sub
#End Region

#Region "Grid"
    Private Sub gridMembers_R_ServiceGetListRecord(poEntity As Object, ByRef poListEntityResult As Object) Handles gridMembers.R_ServiceGetListRecord
        ' poEntity is not used; the query is built from _oDept. Each returned row is copied into a
        ' new GSM00510DTO stamped with the department's keys, so every grid row carries what
        ' locking and delete need.
        poListEntityResult = _oCls.getListOfUser(New GSM00510DTO With {.CPROPERTY_ID = _oDept.CPROPERTY_ID, .cDeptCode = _oDept.cDeptCode}).
            Select(Function(x) New GSM00510DTO With {.CPROPERTY_ID = _oDept.CPROPERTY_ID, .cDeptCode = _oDept.cDeptCode, .cUserId = x.cUserId,
                                                     .cUserName = x.cUserName, .cCreateBy = x.cCreateBy, .dCreateDate = x.dCreateDate}).ToList()
    End Sub

    ''' <summary>A new member needs a user id.</summary>
    Private Sub gridMembers_R_Validation(poGridCellCollection As GridViewCellInfoCollection, peGridMode As R_eGridMode, ByRef plCancel As Boolean, ByRef pcMessage As String) Handles gridMembers.R_Validation
        ' An untouched cell or one holding only blanks cancels the save with the message below.
        If String.IsNullOrWhiteSpace(CStr(poGridCellCollection("cUserId").Value)) Then
            plCancel = True
            pcMessage = "User id is required."
        End If
    End Sub

    Private Sub gridMembers_R_Saving(poEntity As Object, poGridCellCollection As GridViewCellInfoCollection, peGridMode As R_eGridMode) Handles gridMembers.R_Saving
        ' The grid's columns do not supply the department keys or the creator, so they are set
        ' here before R_ServiceSave runs.
        poEntity.CPROPERTY_ID = _oDept.CPROPERTY_ID
        poEntity.cDeptCode = _oDept.cDeptCode
        poEntity.cCreateBy = R_GlobalVar.UserId
    End Sub

    Private Sub gridMembers_R_ServiceSave(poEntity As Object, peGridMode As R_eGridMode, ByRef poEntityResult As Object) Handles gridMembers.R_ServiceSave
        poEntityResult = _oCls.R_Save(poEntity, eCRUDMode.AddMode)
    End Sub

    Private Sub gridMembers_R_ServiceDelete(poEntity As Object) Handles gridMembers.R_ServiceDelete
        ' The keys are stamped again before the delete, so the delete always targets this
        ' department.
        poEntity.CPROPERTY_ID = _oDept.CPROPERTY_ID
        poEntity.cDeptCode = _oDept.cDeptCode
        _oCls.R_Delete(poEntity)
    End Sub
#End Region

#Region "Upload"
    ''' <summary>Sends the user ids of the text box as the department's members; the server runs GSM00510Cls.</summary>
    Private Sub btnUpload_Click(sender As Object, e As EventArgs) Handles btnUpload.Click
        ' Exceptions are collected into loEx and shown in one dialog instead of escaping the click
        ' handler.
        Dim loEx As New R_Exception
        Try
            ' The server class is named by a string. BigObject holds one DTO per comma piece,
            ' trimmed: "U01, U02" gives "U01" and "U02". Empty text still yields one entry with an
            ' empty id.
            Dim loPar As New R_BatchParameter With {.ClassName = "GSM00500Back.GSM00510Cls", .COMPANY_ID = R_GlobalVar.CompId, .USER_ID = R_GlobalVar.UserId,
                .BigObject = txtUpload.Text.Split(","c).Select(Function(x) New GSM00500CommonDTO With {.cUserId = x.Trim()}).ToList()}
            ' The DTOs carry only user ids, so the department key and the caller go as user
            ' parameters.
            loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cUserId", R_GlobalVar.UserId))
            loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("CPROPERTY_ID", _oDept.CPROPERTY_ID))
            loPar.UserParameters.Add(New KeyValuePair(Of String, Object)("cDeptCode", _oDept.cDeptCode))
            ' The new client reports progress into the bar and the label.
            _oUpload = New R_ProcessAndUploadClient(New BackgroundWorker, barUpload, lblUpload)
            _oUpload.R_BatchProcess(loPar, 1)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>Done: the grid shows the new members; a run with errors shows the server's error rows.</summary>
    Private Sub _oUpload_ProcessComplete(pcKeyGuid As String, poProcessResultMode As eProcessResultMode) Handles _oUpload.ProcessComplete
        Dim loEx As New R_Exception
        Try
            ' Error rows are fetched only for asynchronous runs, keyed by the run's guid plus
            ' company and user.
            If poProcessResultMode = eProcessResultMode.Asynchronous Then
                For Each loError As R_ErrorStatusReturn In _oUpload.R_GetErrorProcess(New R_UploadAndProcessKey With {.COMPANY_ID = R_GlobalVar.CompId, .USER_ID = R_GlobalVar.UserId, .KEY_GUID = pcKeyGuid})
                    ' Each server error row is added under its sequence number.
                    loEx.Add(loError.SeqNo.ToString(), loError.ErrDescp)
                Next
            End If
            ' The grid is refreshed in every mode, so stored members appear even when some rows
            ' failed.
            gridMembers.R_RefreshGrid(_oDept)
        Catch ex As Exception
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If
    End Sub

    Private Sub _oUpload_ProcessError(pcKeyGuid As String, ex As R_Exception) Handles _oUpload.ProcessError
        ' Errors raised by the run itself are shown as they come.
        R_DisplayException(ex)
    End Sub
#End Region

End Class
