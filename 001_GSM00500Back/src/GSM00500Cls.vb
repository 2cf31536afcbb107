' Maintains a tree of departments for each property, stored in GSM_DEPARTMENT, where each row
' names its parent through CPARENT_DEPT and carries a numeric level, an active flag and links from
' the transaction tables. The R_Display, R_Saving and R_Deleting overrides check and then read,
' add, edit or remove one department. The public methods serve department lists, combo sources,
' activation, moving, first-time seeding, upload pre-checks and an Excel batch upload. Each public
' method opens its own connection through R_Db.GetConnection and closes and disposes it in its
' Finally block, except getRecordById, which runs on a connection its caller owns and leaves it
' open. Failures are collected in an R_Exception and handed to ThrowExceptionIfErrors only after
' the connection is released, and SQL text is built by concatenation with DTO string values passed
' through EscapeSql.
Imports R_Common
Imports R_BackEnd

Imports GSM00500Common
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GSM00500BackResources

''' <summary>
''' Check failures are reported by adding R_Utility.R_GetError(GetType(Resources_Dummy_Class), key)
''' entries, where the key (PSUSED, PSEXIST, PSCOMPARE and so on) selects the message. Each one is
''' followed by Exit Try, so the remaining SQL is skipped but the Finally still closes the
''' connection.
''' </summary>
Public Class GSM00500Cls
    Inherits R_BusinessObject(Of GSM00500DTO)
    Implements R_IBatchProcess

    ''' <summary>
    ''' Instance of the resource class; the error lookups in this class pass its type through
    ''' GetType and do not use this instance.
    ''' </summary>
    Dim GSM00500Resources As New Resources_Dummy_Class()

#Region "Method Service"

    ''' <summary>
    ''' Returns the departments of one property ordered by code, each with a display label cNodeName
    ''' built in SQL as "[level] code - name". For example, level 2, code "D01  " and name "Finance"
    ''' give "[2] D01 - Finance" once RTRIM strips the padding.
    ''' </summary>
    Public Function getListOfDepartments(poParam As GSM00500DTO) As List(Of GSM00500StreamingDTO)
        Dim lcQuery As String
        Dim lcWhereClause As String
        Dim Table As List(Of GSM00500StreamingDTO)

        Dim lcError As New R_Exception
        Dim loDb As New R_Db
        Dim loConn As DbConnection

        loConn = loDb.GetConnection()

        Try
            ' When poParam.lActiveFlag is False the query keeps only rows with LACTIVE_FLAG = 1.
            ' When it is True no flag filter is added, so inactive departments are listed too.
            If poParam.lActiveFlag = False Then
                lcWhereClause = " AND A.LACTIVE_FLAG= 1 "
            Else
                lcWhereClause = ""
            End If

            lcQuery = String.Format("SELECT A.CPROPERTY_ID as CPROPERTY_ID " & _
                                    " , A.CDEPT_CODE as cDeptCode " & _
                                    " , A.CDEPT_NAME as cDeptName " & _
                                    " , A.LEVERYONE_FLAG  as lEveryoneFlag" & _
                                    " , A.LACTIVE_FLAG  as lActiveFlag" & _
                                    " , A.CNON_ACTIVE_DATE  as cNonActiveDate" & _
                                    " , A.CUPDATE_BY as cUpdateBy" & _
                                    " , A.DUPDATE_DATE as dUpdateDate " & _
                                    " , A.CCREATE_BY as cCreateBy" & _
                                    " , A.DCREATE_DATE as dCreateDate " & _
                                    " ,('[' + convert(varchar,A.IDEPT_LEVEL) + ']'+ ' ' +  RTRIM(A.CDEPT_CODE) + ' - ' + A.CDEPT_NAME) as cNodeName " & _
                                    " FROM GSM_DEPARTMENT A (NOLOCK) " & _
                                    " WHERE A.CPROPERTY_ID ='" + EscapeSql(poParam.CPROPERTY_ID) + "' " & lcWhereClause & _
                                    " ORDER BY A.CDEPT_CODE ASC ")

            Table = loDb.SqlExecObjectQuery(Of GSM00500StreamingDTO)(lcQuery, loConn, False)

        Catch ex As Exception
            lcError.Add(ex)
        Finally
            ' This close-then-dispose block ends every method that opens its own connection, so it
            ' runs whether the query succeeded, threw, or was left early by Exit Try.
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        lcError.ThrowExceptionIfErrors()

        Return Table
    End Function

    ''' <summary>
    ''' Compares rows read from an uploaded sheet with the database. For each input row it looks up
    ''' the department by property and code and also looks up the parent's name, then emits a copy
    ''' of the input values flagged by whether the code already exists. When no query fails, the
    ''' output has the same count and order as poList, and an empty list gives an empty result.
    ''' </summary>
    Public Function getDeptDB(poList As List(Of GSM00500ExcelDTO)) As List(Of GSM00500ExcelDTO)
        Dim loReturn As New List(Of GSM00500ExcelDTO)
        Dim loResult As New GSM00500ExcelDTO
        Dim lcQuery As String
        ' lcCenterName is not assigned again after this line, so every returned row carries an
        ' empty cCenterName.
        Dim lcCenterName As String = ""
        Dim lcParentDeptName As String

        Dim lcError As New R_Exception
        Dim loDb As New R_Db
        Dim loConn As DbConnection

        loConn = loDb.GetConnection()

        Try
            ' Two queries run for each input row on the one connection, so a sheet of 50 rows
            ' costs 100 round trips. An exception on any row stops the loop at that row.
            For Each loData In poList
                lcQuery = String.Format("select A.CPARENT_DEPT as cParentDept,A.IDEPT_LEVEL as iDeptLevel,A.CCENTER_CODE As cCenterCode," & _
                            " A.CPROPERTY_ID As CPROPERTY_ID,A.CDEPT_CODE As cDeptCode,A.CDEPT_NAME As cDeptName, A.CNON_ACTIVE_DATE As cNonActiveDate," & _
                            " A.LACTIVE_FLAG As lActiveFlag,A.LEVERYONE_FLAG As lEveryoneFlag FROM GSM_DEPARTMENT A (NOLOCK) Where A.CPROPERTY_ID = '" + EscapeSql(loData.CPROPERTY_ID) + "' And A.CDEPT_CODE = '" + EscapeSql(loData.cDeptCode) + "'")
                ' Only whether this lookup returns a row matters. Its column values are not copied
                ' into the output, which is built entirely from loData.
                loResult = loDb.SqlExecObjectQuery(Of GSM00500ExcelDTO)(lcQuery, loConn, False).FirstOrDefault
                ' ISNULL around a scalar subquery always yields exactly one row. lcParentDeptName
                ' is therefore the parent's name, or the literal "*** Not Found ***" when no
                ' department in the property has cParentDeptCode as its code.
                lcQuery = String.Format("SELECT ISNULL((SELECT CDEPT_NAME FROM GSM_DEPARTMENT (NOLOCK) WHERE CPROPERTY_ID = '{0}' AND CDEPT_CODE = '{1}'),'*** Not Found ***')", EscapeSql(loData.CPROPERTY_ID), EscapeSql(loData.cParentDeptCode))
                lcParentDeptName = loDb.SqlExecObjectQuery(Of String)(lcQuery, loConn, False).FirstOrDefault

                ' A code not yet in the table comes back with lExist False and lSelected True, so
                ' it starts preselected. An existing code comes back with lExist True and
                ' lSelected False.
                If loResult Is Nothing Then
                    loReturn.Add(New GSM00500ExcelDTO() _
                                 With {.cDeptCode = loData.cDeptCode _
                                 , .cParentDeptCode = loData.cParentDeptCode _
                                 , .cParentDeptName = lcParentDeptName _
                                 , .iDeptLevel = loData.iDeptLevel _
                                 , .cDeptName = loData.cDeptName _
                                 , .cCenterCode = loData.cCenterCode _
                                 , .cCenterName = lcCenterName _
                                 , .lEveryoneFlag = loData.lEveryoneFlag _
                                 , .lActiveFlag = loData.lActiveFlag _
                                 , .cNonActiveDate = loData.cNonActiveDate _
                                 , .lExist = False _
                                 , .lSelected = True})
                Else
                    loReturn.Add(New GSM00500ExcelDTO() _
                                 With {.cDeptCode = loData.cDeptCode _
                                 , .cParentDeptCode = loData.cParentDeptCode _
                                 , .cParentDeptName = lcParentDeptName _
                                 , .iDeptLevel = loData.iDeptLevel _
                                 , .cDeptName = loData.cDeptName _
                                 , .cCenterCode = loData.cCenterCode _
                                 , .cCenterName = lcCenterName _
                                 , .lEveryoneFlag = loData.lEveryoneFlag _
                                 , .lActiveFlag = loData.lActiveFlag _
                                 , .cNonActiveDate = loData.cNonActiveDate _
                                 , .lExist = True _
                                 , .lSelected = False})
                End If
            Next
        Catch ex As Exception
            lcError.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try
        lcError.ThrowExceptionIfErrors()
        Return loReturn
    End Function

    ''' <summary>
    ''' Reads one department together with its parent's name, using the caller's connection, which
    ''' it neither opens nor closes. This lets R_Display, ActivateProcess and
    ''' RSP_GSM_DEPARTMENT_MOVE_DEPARTMENT read back on the connection they already hold. The LEFT
    ''' JOIN to alias C keeps the row when the parent code has no match, leaving cParentDeptName
    ''' null. cNodeName here has no dash, e.g. "[2] D01 Finance".
    ''' </summary>
    Public Function getRecordById(poParam As GSM00500DTO, poConn As DbConnection) As GSM00500DTO


        Dim loResult As GSM00500DTO = New GSM00500DTO
        Dim lcQuery As String

        Dim lcError As New R_Exception
        Dim loDb As New R_Db

        Try
            lcQuery = String.Format("SELECT A.CPROPERTY_ID as CPROPERTY_ID" & _
                                "  , A.CPARENT_DEPT as cParentDept" & _
                                "  , C.CDEPT_NAME AS cParentDeptName" & _
                                "  , A.IDEPT_LEVEL as iDeptLevel" & _
                                "  , A.CDEPT_CODE as cDeptCode" & _
                                "  , A.CDEPT_NAME as cDeptName" & _
                                "  , A.CCENTER_CODE as cCenterCode" & _
                                "  , A.LEVERYONE_FLAG  as lEveryoneFlag" & _
                                " , A.LACTIVE_FLAG  as lActiveFlag" & _
                                " , A.CNON_ACTIVE_DATE  as cNonActiveDate" & _
                                " , A.CUPDATE_BY as cUpdateBy" & _
                                " , A.DUPDATE_DATE as dUpdateDate " & _
                                " , A.CCREATE_BY as cCreateBy" & _
                                " , A.DCREATE_DATE as dCreateDate " & _
                                " ,('[' + convert(varchar,A.IDEPT_LEVEL) + ']'+ ' ' +  RTRIM(A.CDEPT_CODE) + ' ' + A.CDEPT_NAME) as cNodeName " & _
                                " FROM GSM_DEPARTMENT A (NOLOCK) " & _
                                " LEFT JOIN GSM_DEPARTMENT C (NOLOCK) ON A.CPROPERTY_ID = C.CPROPERTY_ID AND A.CPARENT_DEPT = C.CDEPT_CODE" & _
                                "  WHERE A.CPROPERTY_ID ='" + EscapeSql(poParam.CPROPERTY_ID) + "' AND A.CDEPT_CODE='" + EscapeSql(poParam.cDeptCode) + "'")


            ' FirstOrDefault replaces the preallocated DTO with Nothing when property and code
            ' match no row, so callers can receive Nothing.
            loResult = loDb.SqlExecObjectQuery(Of GSM00500DTO)(lcQuery, poConn, False).FirstOrDefault


        Catch ex As Exception
            lcError.Add(ex)
        End Try

        lcError.ThrowExceptionIfErrors()

        Return loResult
    End Function

#End Region

    ''' <summary>
    ''' Deletes a department only after four checks, run in this order and stopping at the first
    ''' hit. Any row for this property and code in GSM_TRANSACTION_NUMBER, GSM_TRANSACTION_APPROVAL
    ''' or GSM_TRANSACTION_DEPARTMENT gives PSUSED, and the child-link check gives PSPARENT.
    ''' </summary>
    Protected Overrides Sub R_Deleting(ByVal poEntity As GSM00500DTO)
        Dim loRtn As Integer
        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim loResult As New GSM00500DTO

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            With poEntity

                lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_TRANSACTION_NUMBER (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(.cDeptCode) + "'")
                ' "SELECT TOP 1 1" yields either a single 1 or no row. FirstOrDefault on an empty
                ' Integer list gives 0, so loRtn is 1 when a reference exists and 0 otherwise.
                loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                If loRtn > 0 Then
                    loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSUSED"))
                    Exit Try
                End If

                lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_TRANSACTION_APPROVAL (NOLOCK)WHERE CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(.cDeptCode) + "'")
                loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                If loRtn > 0 Then
                    loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSUSED"))
                    Exit Try
                End If

                lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_TRANSACTION_DEPARTMENT (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(.cDeptCode) + "' ")
                loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                If loRtn > 0 Then
                    loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSUSED"))
                    Exit Try
                End If

                ' Alias A is any department whose CPARENT_DEPT is the code being deleted, and B is
                ' the department itself. The check therefore fires only when this department has
                ' at least one child and its own LACTIVE_FLAG is 1; the child's flag plays no
                ' part.
                lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_DEPARTMENT A(NOLOCK) INNER JOIN GSM_DEPARTMENT B (NOLOCK) ON A.CPROPERTY_ID = B.CPROPERTY_ID AND A.CPARENT_DEPT = B.CDEPT_CODE WHERE A.CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' AND A.CPARENT_DEPT = '" + EscapeSql(.cDeptCode) + "'  AND B.LACTIVE_FLAG = 1")
                loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                If loRtn > 0 Then
                    loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSPARENT"))
                    Exit Try
                End If

                ' The DELETE runs only when none of the checks above fired. Its affected-row count
                ' lands in loRtn and is not examined, so a code with no stored row passes without
                ' error.
                lcQuery = String.Format("DELETE GSM_DEPARTMENT WHERE CPROPERTY_ID= '{0}' AND CDEPT_CODE='{1}' ", EscapeSql(.CPROPERTY_ID), EscapeSql(.cDeptCode))
                loRtn = loDb.SqlExecNonQuery(lcQuery, loConn, False)

            End With

        Catch ex As Exception

            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If

        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Opens a connection only to hand it to getRecordById, then closes it. The result is Nothing
    ''' when no department matches.
    ''' </summary>
    Protected Overrides Function R_Display(poEntity As GSM00500DTO) As GSM00500DTO
        Dim loEx As New R_Exception
        Dim loData As GSM00500DTO = New GSM00500DTO
        Dim loDb As R_Db
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            loData = getRecordById(poEntity, loConn)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If

        End Try

        loEx.ThrowExceptionIfErrors()
        Return loData
    End Function

    ''' <summary>
    ''' Checks and writes one department in add or edit mode. One existence query for property and
    ''' code feeds both branches: on add it tests for a duplicate, on edit it tests that the row is
    ''' present. Any other mode value runs only that query.
    ''' </summary>
    Protected Overrides Sub R_Saving(ByVal poNewEntity As GSM00500DTO, ByVal poCRUDMode As R_Common.eCRUDMode)

        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim loRtn As Integer
        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim loResultValidate As GSM00500DTO = New GSM00500DTO

        loDb = New R_Db()
        loConn = loDb.GetConnection()
        Try


            With poNewEntity
                '===================================================Validation

                'check existing data
                lcQuery = String.Format("Select top 1 1 From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' And CDEPT_CODE = '" + EscapeSql(.cDeptCode) + "'")

                ' loRtn holds 1 when the code exists and 0 when it does not. Later checks in each
                ' branch overwrite it.
                loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault
                '===================================================Insert
                If poCRUDMode = R_Common.eCRUDMode.AddMode Then

                    ' In add mode an existing code is refused with PSEXIST before any other check
                    ' runs.
                    If loRtn > 0 Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSEXIST"))
                        Exit Try
                    End If

                    lcQuery = String.Format("Select IDEPT_LEVEL AS iDeptLevel From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' And CDEPT_CODE = '" & EscapeSql(.cParentDept) & "'")
                    loResultValidate = loDb.SqlExecObjectQuery(Of GSM00500DTO)(lcQuery, loConn, False).FirstOrDefault

                    ' A department's level must be strictly greater than its parent's. With the
                    ' parent at level 1, level 1 is refused with PSCOMPARE and level 2 passes.
                    If .iDeptLevel <= loResultValidate.iDeptLevel Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSCOMPARE"))
                        Exit Try
                    End If

                    ' Looks for a stored row with this code whose parent row has LACTIVE_FLAG = 0,
                    ' and refuses with PSPARENTACTIVE on a match.
                    lcQuery = String.Format(" SELECT TOP 1 1 FROM GSM_DEPARTMENT A (NOLOCK) " & _
                              " INNER JOIN GSM_DEPARTMENT B (NOLOCK) ON A.CPROPERTY_ID = B.CPROPERTY_ID AND A.CPARENT_DEPT = B.CDEPT_CODE " & _
                              " WHERE A.CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' " & _
                              " AND A.CDEPT_CODE = '" + EscapeSql(.cDeptCode) + "' " & _
                              " AND B.LACTIVE_FLAG = 0 ")
                    loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                    If loRtn = 1 Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSPARENTACTIVE"))
                        Exit Try
                    End If


                    ' The ten arguments go to RSP_GSM_DEPARTMENT_ADD by position. The level is
                    ' left unquoted because it is numeric, and the sixth slot gets an empty string
                    ' where the edit call passes cCenterCode. The two flags become "1" or "0", and
                    ' cCreateBy is the audit user.
                    lcQuery = String.Format("EXEC RSP_GSM_DEPARTMENT_ADD '{0}','{1}','{2}','{3}',{4},'{5}','{6}','{7}','{8}','{9}'" _
                                            , EscapeSql(.CPROPERTY_ID) _
                                            , EscapeSql(.cParentDept) _
                                            , EscapeSql(.cDeptCode) _
                                            , EscapeSql(.cDeptName) _
                                            , .iDeptLevel _
                                            , "" _
                                            , IIf(.lEveryoneFlag = True, "1", "0") _
                                            , IIf(.lActiveFlag = True, "1", "0") _
                                            , EscapeSql(.cNonActiveDate) _
                                            , EscapeSql(.cCreateBy))

                    loDb.SqlExecNonQuery(lcQuery, loConn, False)


                    '===================================================Edit
                ElseIf poCRUDMode = R_Common.eCRUDMode.EditMode Then

                    ' In edit mode a code with no stored row is refused with PSNOTFOUND.
                    If loRtn = 0 Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSNOTFOUND"))
                        Exit Try
                    End If

                    ' Reads the stored active flag so the parent and child checks below run only
                    ' when this save changes it. A save that keeps the flag as stored skips both.
                    lcQuery = String.Format("Select CPROPERTY_ID as CPROPERTY_ID,LACTIVE_FLAG as lActiveFlag From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' And CDEPT_CODE = '" + EscapeSql(.cDeptCode) + "'")
                    loResultValidate = loDb.SqlExecObjectQuery(Of GSM00500DTO)(lcQuery, loConn, False).FirstOrDefault

                    If .lActiveFlag <> loResultValidate.lActiveFlag Then
                        ' Deactivation is refused with PSCHECKCHILD while any department naming
                        ' this one as its parent is still active.
                        If .lActiveFlag = False Then
                            lcQuery = String.Format("Select top 1 1 From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' And CPARENT_DEPT = '" + EscapeSql(.cDeptCode) + "' AND LACTIVE_FLAG = 1")
                            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                            If loRtn = 1 Then
                                loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSCHECKCHILD"))
                                Exit Try
                            End If
                        ' Activation is refused with PSCHECKACTIVE when the parent named in the
                        ' saved entity is inactive.
                        ElseIf .lActiveFlag = True Then
                            lcQuery = String.Format("Select top 1 1 From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' And CDEPT_CODE = '" + EscapeSql(.cParentDept) + "' AND LACTIVE_FLAG = 0")
                            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                            If loRtn = 1 Then
                                loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSCHECKACTIVE"))
                                Exit Try
                            End If

                        End If


                    End If
                    ' The edit path repeats the add path's level rule against the parent named in
                    ' the entity. Changing either the level or the parent must still leave the
                    ' level above the parent's.
                    lcQuery = String.Format("Select IDEPT_LEVEL AS iDeptLevel From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(.CPROPERTY_ID) + "' And CDEPT_CODE = '" & EscapeSql(.cParentDept) & "'")
                    loResultValidate = loDb.SqlExecObjectQuery(Of GSM00500DTO)(lcQuery, loConn, False).FirstOrDefault

                    If .iDeptLevel <= loResultValidate.iDeptLevel Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSCOMPARE"))
                        Exit Try
                    End If

                    ' Same argument layout as the add procedure, except that the sixth slot
                    ' carries cCenterCode and the last carries cUpdateBy.
                    lcQuery = String.Format("EXEC RSP_GSM_DEPARTMENT_EDIT '{0}','{1}','{2}','{3}',{4},'{5}','{6}','{7}','{8}','{9}'" _
                                            , EscapeSql(.CPROPERTY_ID) _
                                            , EscapeSql(.cParentDept) _
                                            , EscapeSql(.cDeptCode) _
                                            , EscapeSql(.cDeptName) _
                                            , .iDeptLevel _
                                            , EscapeSql(.cCenterCode) _
                                            , IIf(.lEveryoneFlag = True, "1", "0") _
                                            , IIf(.lActiveFlag = True, "1", "0") _
                                            , EscapeSql(.cNonActiveDate) _
                                            , EscapeSql(.cUpdateBy))

                    loDb.SqlExecNonQuery(lcQuery, loConn, False)

                End If
            End With

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try
        'Throw the error
        loEx.ThrowExceptionIfErrors()
    End Sub


#Region "Entity Service"

    ''' <summary>
    ''' Marks a department active after two parent checks and returns the record as re-read
    ''' afterwards. The first check follows the stored CPARENT_DEPT link and gives PSCHECKACTIVATE
    ''' when that parent is inactive. The second uses cParentDept from the parameter and gives
    ''' PSCHECKACTIVE.
    ''' </summary>
    Public Function ActivateProcess(ByVal poParam As GSM00500DTO) As GSM00500DTO

        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim loRtn As Integer
        Dim loResult As New GSM00500DTO

        Dim loDb As R_Db
        Dim loConn As DbConnection
        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_DEPARTMENT A (NOLOCK) " & _
                      " INNER JOIN GSM_DEPARTMENT B (NOLOCK)  " & _
                      " on A.CPROPERTY_ID = B.CPROPERTY_ID AND A.CPARENT_DEPT = B.CDEPT_CODE " & _
                      " WHERE  A.CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "'  AND A.CDEPT_CODE ='" + EscapeSql(poParam.cDeptCode) + "' " & _
                      " AND B.LACTIVE_FLAG = 0")
            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault
            If loRtn > 0 Then
                loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSCHECKACTIVATE"))
                Exit Try
            End If

            lcQuery = String.Format("Select top 1 1 From GSM_DEPARTMENT (Nolock) Where CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "' And CDEPT_CODE = '" + EscapeSql(poParam.cParentDept) + "' AND LACTIVE_FLAG = 0")

            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault
            If loRtn = 1 Then
                loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSCHECKACTIVE"))
                Exit Try
            End If

            ' Activation also empties CNON_ACTIVE_DATE and stamps CUPDATE_BY and DUPDATE_DATE,
            ' taking the date from the server clock through GETDATE().
            lcQuery = String.Format("UPDATE GSM_DEPARTMENT SET LACTIVE_FLAG = 1 " & _
                      ",CNON_ACTIVE_DATE=''" & _
                      ",CUPDATE_BY='" & EscapeSql(poParam.cUpdateBy) & "'" & _
                      ",DUPDATE_DATE=GETDATE()" & _
                      " WHERE CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(poParam.cDeptCode) + "'")
            loRtn = loDb.SqlExecNonQuery(lcQuery, loConn, False)

            ' Reading back on the same still-open connection returns the row as updated, including
            ' the new audit values.
            loResult = getRecordById(poParam, loConn)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try
        If loEx.Haserror Then
            loEx.ThrowExceptionIfErrors()
        End If
        Return loResult
    End Function

    ''' <summary>
    ''' Supplies combo items for one property's centers, keeping only active ones and mapping code
    ''' and name to cCode and cDesc.
    ''' </summary>
    Public Function getCmbCenterCode(ByVal poParam As GSM00500DTO) As List(Of GSM00500StreamingDTO)
        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim loEx As New R_Exception
        Dim lcQuery As String

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Dim loResult As New List(Of GSM00500StreamingDTO)

        Try
            lcQuery = String.Format("SELECT CCENTER_CODE as cCode, CCENTER_NAME as cDesc" & _
                            " FROM GSM_CENTER (NOLOCK) WHERE CPROPERTY_ID = '" & EscapeSql(poParam.CPROPERTY_ID) & "' AND LACTIVE_FLAG = 1")
            loResult = loDb.SqlExecObjectQuery(Of GSM00500StreamingDTO)(lcQuery, loConn, False)

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        If loEx.Haserror = True Then
            loEx.ThrowExceptionIfErrors()
        End If
        Return loResult
    End Function

    ''' <summary>
    ''' Returns 1 when at least one department in the property names poParam.cDeptCode as its
    ''' parent, regardless of active flags, and 0 when none does.
    ''' </summary>
    Public Function CheckLevelChild(ByVal poParam As GSM00500DTO) As Integer
        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim liRetVal As Integer

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_DEPARTMENT (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "' AND CPARENT_DEPT = '" + EscapeSql(poParam.cDeptCode) + "'")
            liRetVal = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        If loEx.Haserror Then
            loEx.ThrowExceptionIfErrors()
        End If

        Return liRetVal
    End Function

    ''' <summary>
    ''' Seeds the department tree for a property by running RSP_GSM_DEPARTMENT_FIRST_TIME, but only
    ''' when the property has no department rows yet. Calls after the first therefore run only the
    ''' check.
    ''' </summary>
    Public Sub InitializeDepartment(ByVal pcCompId As String, ByVal pcUserId As String)

        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim liRetVal As Integer

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_DEPARTMENT (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(pcCompId) + "'")
            liRetVal = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

            If liRetVal = 0 Then
                lcQuery = String.Format("EXEC RSP_GSM_DEPARTMENT_FIRST_TIME '" + EscapeSql(pcCompId) + "','" + EscapeSql(pcUserId) + "'")
                ' The integer read back from the procedure is stored in liRetVal and not used
                ' afterwards.
                liRetVal = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault
            End If
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        If loEx.Haserror Then
            loEx.ThrowExceptionIfErrors()
        End If
    End Sub

#Region "EXCEL"
    ''' <summary>
    ''' Runs the Excel department upload as one transaction on one connection. The deserialized rows
    ''' are bulk-copied into a session temp table, RSP_UPLOAD_DEPARTMENT processes them, and the
    ''' upload status is written.
    ''' </summary>
    Public Sub R_BatchProcess(poBatchProcessPar As R_Common.R_BatchProcessPar) Implements R_Common.R_IBatchProcess.R_BatchProcess

        Dim lcQuery As String

        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            ' The three user parameters are matched by key ignoring case, so "ENCKEY" and "encKey"
            ' are treated alike. Their values later go through Convert.ToString, which turns
            ' Nothing into an empty string.
            Dim lcEncKey As Object = poBatchProcessPar.UserParameters.Where(Function(x) x.Key.Equals("encKey", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault().Value
            Dim lcOverwrite As Object = poBatchProcessPar.UserParameters.Where(Function(x) x.Key.Equals("lOverwrite", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault().Value

            Dim lcPropertyId As Object = poBatchProcessPar.UserParameters.Where(Function(x) x.Key.Equals("cPropertyId", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault().Value

            ' TransactionScopeOption.Required joins an ambient transaction if one exists, or
            ' starts a new one. The work commits only if loScope.Complete is reached; leaving the
            ' Using block through an exception rolls it back.
            Using loScope As New Transactions.TransactionScope(Transactions.TransactionScopeOption.Required)
                Dim loExcel As List(Of ExcelDTO) = DirectCast(R_Utility.Deserialize(poBatchProcessPar.BigObject), List(Of ExcelDTO))
                ' #RAW_DATA is a local temp table, visible only to this connection's session. That
                ' is why the CREATE, the bulk insert and the procedure that reads the table all
                ' share loConn.
                lcQuery = " CREATE TABLE #RAW_DATA " & _
                          "( " & _
                          "            SequenceNo             INT, " & _
                          "            ParentDepartment       VARCHAR(8), " & _
                          "            DepartmentLevel        INT, " & _
                          "            DepartmentCode         VARCHAR(8), " & _
                          "            DepartmentName         NVARCHAR(50), " & _
                          "            IsAvailableForEveryone BIT, " & _
                          "            IsActive               BIT, " & _
                          "            InactiveDate           VARCHAR(8) " & _
                          ")"
                loDb.SqlExecNonQuery(lcQuery, loConn, False)
                ' R_BulkInsert takes a SqlConnection, so the DbConnection from GetConnection is
                ' cast with DirectCast, which throws InvalidCastException for any other connection
                ' type.
                loDb.R_BulkInsert(DirectCast(loConn, SqlClient.SqlConnection), "#RAW_DATA", loExcel)
                ' The arguments are the property, the user id, the batch key guid, the encryption
                ' key value and the overwrite flag as text.
                lcQuery = String.Format("EXEC RSP_UPLOAD_DEPARTMENT '{0}','{1}','{2}','{3}','{4}' " _
                                       , EscapeSql(Convert.ToString(lcPropertyId)) _
                                       , poBatchProcessPar.Key.USER_ID _
                                       , poBatchProcessPar.Key.KEY_GUID _
                                       , EscapeSql(Convert.ToString(lcEncKey)) _
                                       , EscapeSql(Convert.ToString(lcOverwrite)))
                loDb.SqlExecNonQuery(lcQuery, loConn, False)

                ' Records a status row for this batch key with the values 1, "Process Complete"
                ' and 1 inside the same transaction, so a rollback also discards the status.
                lcQuery = String.Format("EXEC RSP_WriteUploadProcessStatus '{0}','{1}','{2}',{3},'{4}',{5}", _
                      poBatchProcessPar.Key.COMPANY_ID, poBatchProcessPar.Key.USER_ID, _
                      poBatchProcessPar.Key.KEY_GUID, 1, String.Format("Process Complete"), 1)
                loDb.SqlExecNonQuery(lcQuery, loConn, False)
                loScope.Complete()
            End Using

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try
        'Throw the error
        loEx.ThrowExceptionIfErrors()
    End Sub
#End Region

    ''' <summary>
    ''' Returns True only when the query's first row holds 1. That requires at least one department
    ''' of the property with IDEPT_LEVEL above 0 and NNUMBER_OF_USE equal to 0, and no rows for the
    ''' property in GSM_TRANSACTION_NUMBER, GSM_TRANSACTION_APPROVAL or GSM_TRANSACTION_DEPARTMENT.
    ''' An empty result reads as 0 and gives False.
    ''' </summary>
    Public Function CheckLoad(ByVal pcCompId As String) As Boolean

        Dim lcQuery As String
        Dim loRtn As Integer
        Dim llRtnloadvalidate As Boolean

        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim loEx As New R_Exception
        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            lcQuery = String.Format("SELECT 1 FROM GSM_DEPARTMENT (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(pcCompId) + "' " & _
                      " AND IDEPT_LEVEL > 0 AND NNUMBER_OF_USE = 0" & _
                      " AND NOT EXISTS (SELECT TOP 1 1 FROM GSM_TRANSACTION_NUMBER (NOLOCK)" & _
                      " WHERE CPROPERTY_ID = '" + EscapeSql(pcCompId) + "')" & _
                      " AND NOT EXISTS (SELECT TOP 1 1 FROM GSM_TRANSACTION_APPROVAL (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(pcCompId) + "')" & _
                      " AND NOT EXISTS (SELECT TOP 1 1 FROM GSM_TRANSACTION_DEPARTMENT  (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(pcCompId) + "')" & _
                      " AND NOT EXISTS(SELECT TOP 1 1 FROM GSM_TRANSACTION_DEPARTMENT (NOLOCK) WHERE CPROPERTY_ID = '" + EscapeSql(pcCompId) + "')")

            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

            If loRtn = 1 Then
                llRtnloadvalidate = True
            Else
                llRtnloadvalidate = False
            End If

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If

                loConn.Dispose()
                loConn = Nothing
            End If
        End Try


        If loEx.Haserror Then
            loEx.ThrowExceptionIfErrors()
        End If

        Return llRtnloadvalidate
    End Function

    ''' <summary>
    ''' Moves a department under the parent given in cParentDept through the procedure of the same
    ''' name. It then re-reads the record on the same connection, so the returned DTO reflects the
    ''' stored values after the move, including the parent's name.
    ''' </summary>
    Public Function RSP_GSM_DEPARTMENT_MOVE_DEPARTMENT(poParam As GSM00500DTO) As GSM00500DTO

        Dim lcQuery As String
        Dim loRtn As Integer

        Dim loResult As New GSM00500DTO
        Dim loError As New R_Exception
        Dim loDb As R_Db
        Dim loConn As DbConnection
        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            With poParam
                lcQuery = String.Format("exec RSP_GSM_DEPARTMENT_MOVE_DEPARTMENT '" + EscapeSql(.CPROPERTY_ID) + "','" + EscapeSql(.cDeptCode) + "','" + EscapeSql(.cParentDept) + "','" + EscapeSql(.cUpdateBy) + "'  ")
                ' The procedure's integer result is read into loRtn and not checked.
                loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault

                loResult = getRecordById(poParam, loConn)

            End With

        Catch ex As Exception
            loError.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try
        If loError.Haserror Then
            loError.ThrowExceptionIfErrors()
        End If
        Return loResult
    End Function

#End Region

#Region "Method Only"
    ''' <summary>
    ''' Lists the properties that RFT_GET_USER_PROPERTY_LIST returns for a company and user, mapped
    ''' to CCODE and CDESC. The N prefix makes both arguments Unicode literals.
    ''' </summary>
    Public Function getComboPropertyList(ByVal poParam As GSM00500DTO) As List(Of GSM00500CommonDTO)
        Dim loDb As New R_Db
        Dim lcQuery As String
        Dim loEx As R_Exception = New R_Exception()
        Dim Table As New List(Of GSM00500CommonDTO)
        Dim loConn As Common.DbConnection

        Try
            ' Here the connection is opened inside the Try, so a failure in GetConnection is also
            ' collected into loEx.
            loConn = loDb.GetConnection()
            lcQuery = String.Format("SELECT CPROPERTY_ID as CCODE, CPROPERTY_NAME as CDESC FROM RFT_GET_USER_PROPERTY_LIST (N'{0}', N'{1}')", EscapeSql(poParam.cCompanyId), EscapeSql(poParam.cUserId))
            Table = loDb.SqlExecObjectQuery(Of GSM00500CommonDTO)(lcQuery, loConn, False)

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        loEx.ThrowExceptionIfErrors()
        Return Table
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside the quoted literal it is spliced into;
    ''' for example, O'Neil becomes O''Neil. Nothing is returned unchanged, and both String.Format
    ''' and VB string concatenation render it as an empty string between the quotes.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal pcValue As String) As String
        If pcValue Is Nothing Then
            Return pcValue
        End If
        Return pcValue.Replace("'", "''")
    End Function
#End Region

End Class
