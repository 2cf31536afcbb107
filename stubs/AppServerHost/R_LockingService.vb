' Stand-in for the company's application server: Helper/R_LockingService.svc, record locks kept in R_RECORD_LOCK
' for the company and user of the caller's R_Context.
Imports R_Common

''' <summary>
''' Locks and unlocks records. A record locked by another user is refused with that user in LockBy.
''' </summary>
Public Class R_LockingService
    Implements IR_LockingService

    Private Const C_Where As String = " WHERE CCOMPANY_ID = @p0 AND CTABLE_NAME = @p1 AND CKEY_VALUE = @p2"

    ''' <summary>Locks the record for the caller unless another user holds it (locking it again is allowed).</summary>
    Public Function Svc_R_Lock(ByVal poLockPar As R_LockPar) As R_StructureLockResult Implements IR_LockingService.Svc_R_Lock
        Dim lcUserId As String = CStr(R_Context._GetInternalContext("USER_ID"))
        Dim lcLockBy As String = CStr(R_Query("EXEC RSP_R_LOCK @p0, @p1, @p2, @p3", R_Context._GetInternalContext("COMPANY_ID"), poLockPar.CTABLE_NAME, poLockPar.CKEY_VALUE, lcUserId).Rows(0)(0))

        Return _Result(lcLockBy, lcUserId)
    End Function

    ''' <summary>Removes the caller's lock of the record; refused while another user holds it.</summary>
    Public Function Svc_R_Unlock(ByVal poUnlockPar As R_UnlockPar) As R_StructureLockResult Implements IR_LockingService.Svc_R_Unlock
        Dim lcCompanyId As String = CStr(R_Context._GetInternalContext("COMPANY_ID"))
        Dim lcUserId As String = CStr(R_Context._GetInternalContext("USER_ID"))
        Dim lcLockBy As String = lcUserId

        If R_Execute("DELETE FROM R_RECORD_LOCK" & C_Where & " AND CLOCK_BY = @p3", lcCompanyId, poUnlockPar.CTABLE_NAME, poUnlockPar.CKEY_VALUE, lcUserId) = 0 Then
            lcLockBy = If(R_Query("SELECT CLOCK_BY FROM R_RECORD_LOCK" & C_Where, lcCompanyId, poUnlockPar.CTABLE_NAME, poUnlockPar.CKEY_VALUE).Rows.Cast(Of DataRow)().Select(Function(x) CStr(x(0))).FirstOrDefault(), lcUserId)
        End If
        Return _Result(lcLockBy, lcUserId)
    End Function

    Private Shared Function _Result(ByVal pcLockBy As String, ByVal pcUserId As String) As R_StructureLockResult
        Dim llSuccess As Boolean = String.Equals(pcLockBy, pcUserId, StringComparison.OrdinalIgnoreCase)
        Return New R_StructureLockResult With {.IsSuccess = llSuccess, .LockBy = pcLockBy, .Message = If(llSuccess, "", "Locked by " & pcLockBy)}
    End Function

End Class
