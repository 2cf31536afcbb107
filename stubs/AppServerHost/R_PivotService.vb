' Stand-in for the company's application server: Helper/R_PivotService.svc, the programs' pivot layout templates
' kept in R_PIVOT_TEMPLATE per company, owner user and program.
Imports R_Common

''' <summary>
''' Saves, loads, lists and deletes pivot templates. A user's list holds his own templates, the
''' broadcast ones of other users and the initial ("SYSTEM") ones of the program.
''' </summary>
Public Class R_PivotService
    Implements IR_PivotService

    Private Const C_Columns As String = "SELECT CCOMPANY_ID, CUSER_ID, CPROGRAM_ID, CTEMPLATE_ID, CUPDATE_BY, LTEMPLATE_BROADCAST"
    Private Const C_KeyWhere As String = " WHERE CCOMPANY_ID = @p0 AND CUSER_ID = @p1 AND CPROGRAM_ID = @p2 AND CTEMPLATE_ID = @p3"

    ''' <summary>"ADD" refuses an existing template, "EDIT" a missing one; "INITPIVOT" adds or replaces.</summary>
    Public Sub Svc_R_SavePivotTemplate(ByVal poPivotPar As R_PivotPar, ByVal pcMode As String) Implements IR_PivotService.Svc_R_SavePivotTemplate
        Dim loEx As New R_Exception
        Dim llExists As Boolean

        With poPivotPar
            llExists = R_Query("SELECT 1 FROM R_PIVOT_TEMPLATE" & C_KeyWhere, .CCOMPANY_ID, .CUSER_ID, .CPROGRAM_ID, .CTEMPLATE_ID).Rows.Count > 0
            If pcMode = "ADD" AndAlso llExists Then
                loEx.Add("PivotExists", "The pivot template " & .CTEMPLATE_ID & " exists already.")
            ElseIf pcMode = "EDIT" AndAlso Not llExists Then
                loEx.Add("PivotNotFound", "The pivot template " & .CTEMPLATE_ID & " is not found.")
            ElseIf llExists Then
                R_Execute("UPDATE R_PIVOT_TEMPLATE SET LTEMPLATE_BROADCAST = @p4, OTEMPLATE_DATA = @p5, CUPDATE_BY = @p6, DUPDATE_DATE = GETDATE()" & C_KeyWhere,
                          .CCOMPANY_ID, .CUSER_ID, .CPROGRAM_ID, .CTEMPLATE_ID, .LTEMPLATE_BROADCAST, .OTEMPLATE_DATA, .CBY)
            Else
                R_Execute("INSERT INTO R_PIVOT_TEMPLATE (CCOMPANY_ID, CUSER_ID, CPROGRAM_ID, CTEMPLATE_ID, LTEMPLATE_BROADCAST, OTEMPLATE_DATA, CUPDATE_BY, DUPDATE_DATE)" &
                          " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, GETDATE())", .CCOMPANY_ID, .CUSER_ID, .CPROGRAM_ID, .CTEMPLATE_ID, .LTEMPLATE_BROADCAST, .OTEMPLATE_DATA, .CBY)
            End If
        End With
        loEx.ThrowExceptionIfErrors()
    End Sub

    Public Function Svc_R_LoadPivotTemplate(ByVal poPivotPar As R_PivotPar) As R_PivotPar Implements IR_PivotService.Svc_R_LoadPivotTemplate
        Dim loEx As New R_Exception
        Dim loResult As R_PivotPar = Nothing

        With poPivotPar
            Dim loTable As DataTable = R_Query(C_Columns & ", OTEMPLATE_DATA FROM R_PIVOT_TEMPLATE" & C_KeyWhere, .CCOMPANY_ID, .CUSER_ID, .CPROGRAM_ID, .CTEMPLATE_ID)
            If loTable.Rows.Count = 0 Then
                loEx.Add("PivotNotFound", "The pivot template " & .CTEMPLATE_ID & " is not found.")
            Else
                loResult = _ToPivotPar(loTable.Rows(0))
                loResult.OTEMPLATE_DATA = If(IsDBNull(loTable.Rows(0)("OTEMPLATE_DATA")), Nothing, CType(loTable.Rows(0)("OTEMPLATE_DATA"), Byte()))
            End If
        End With
        loEx.ThrowExceptionIfErrors()
        Return loResult
    End Function

    Public Function Svc_R_LoadPivotTemplateList(ByVal poPivotPar As R_PivotPar) As List(Of R_PivotPar) Implements IR_PivotService.Svc_R_LoadPivotTemplateList
        Return R_Query(C_Columns & " FROM R_PIVOT_TEMPLATE WHERE CCOMPANY_ID = @p0 AND CPROGRAM_ID = @p2" &
                       " AND (CUSER_ID = @p1 OR CUSER_ID = 'SYSTEM' OR LTEMPLATE_BROADCAST = 1) ORDER BY CTEMPLATE_ID",
                       poPivotPar.CCOMPANY_ID, poPivotPar.CUSER_ID, poPivotPar.CPROGRAM_ID).Rows.Cast(Of DataRow)().Select(AddressOf _ToPivotPar).ToList()
    End Function

    Public Sub Svc_R_DeletePivotTemplate(ByVal poPivotPar As R_PivotPar) Implements IR_PivotService.Svc_R_DeletePivotTemplate
        With poPivotPar
            R_Execute("DELETE FROM R_PIVOT_TEMPLATE" & C_KeyWhere, .CCOMPANY_ID, .CUSER_ID, .CPROGRAM_ID, .CTEMPLATE_ID)
        End With
    End Sub

    Private Shared Function _ToPivotPar(ByVal poRow As DataRow) As R_PivotPar
        Return New R_PivotPar With {.CCOMPANY_ID = CStr(poRow("CCOMPANY_ID")), .CUSER_ID = CStr(poRow("CUSER_ID")), .CPROGRAM_ID = CStr(poRow("CPROGRAM_ID")),
                                    .CTEMPLATE_ID = CStr(poRow("CTEMPLATE_ID")), .CBY = If(IsDBNull(poRow("CUPDATE_BY")), Nothing, CStr(poRow("CUPDATE_BY"))),
                                    .LTEMPLATE_BROADCAST = CBool(poRow("LTEMPLATE_BROADCAST"))}
    End Function

End Class
