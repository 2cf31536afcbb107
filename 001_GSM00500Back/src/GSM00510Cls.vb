' Manages which users belong to a department of a property, stored as rows of GSM_DEPT_USER keyed
' by property, department code and user ID, with user names taken from SAM_USER. Single rows are
' shown, added and deleted through the R_BusinessObject overrides. Lists feed the screens: a
' department's members, the departments of a property, all users, and a merged list for copying
' members from another department. A batch entry point takes a serialized list of users and
' replaces a department's whole membership with it inside one TransactionScope, reporting the
' outcome through RSP_WriteUploadProcessStatus.
Imports System.Data.Common
Imports System.Linq

Imports R_Common
Imports R_BackEnd
Imports GSM00500Common
Imports GSM00500BackResources

''' <summary>
''' Every method follows one pattern: it makes its own R_Db and connection, gathers any failure into
''' an R_Exception, closes and disposes the connection in Finally, and only then calls
''' ThrowExceptionIfErrors, so no connection is left open when an error is raised.
''' </summary>
Public Class GSM00510Cls
    Inherits R_BusinessObject(Of GSM00510DTO)
    Implements R_IBatchProcess

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, and turns Nothing
    ''' into an empty string. For example, O'Neil becomes O''Neil. Every value concatenated into the
    ''' queries below passes through here.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal pcValue As String) As String
        Return If(pcValue, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Deletes one membership row, but only after checking that the row exists. When it is missing,
    ''' the resource error PSCANNOTDELETE is queued and no DELETE runs.
    ''' </summary>
    Protected Overrides Sub R_Deleting(ByVal poEntity As GSM00510DTO)
        Dim loRtn As Integer
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Dim loCo As New GSM00500DTO
        Try
            lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_DEPT_USER (NOLOCK)" + _
                                    "WHERE CPROPERTY_ID = '" + _
                                    EscapeSql(poEntity.CPROPERTY_ID) + _
                                    "' AND CDEPT_CODE = '" + _
                                    EscapeSql(poEntity.cDeptCode) + _
                                    "' AND CUSER_ID='" + _
                                    EscapeSql(poEntity.cUserId) + "'")

            ' TOP 1 1 returns a single 1 when a row matches and no rows otherwise, so
            ' FirstOrDefault gives 1 or 0. A 0 means there is nothing to delete.
            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault()
            If loRtn = 0 Then
                loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class),
                                             "PSCANNOTDELETE"))
                Exit Try
            End If

            ' Removes the row matching all three keys. Because the user ID is part of the key,
            ' other members of the department are untouched.
            lcQuery = String.Format("DELETE GSM_DEPT_USER WHERE CPROPERTY_ID = '" + _
                      EscapeSql(poEntity.CPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(poEntity.cDeptCode) + "' AND CUSER_ID = '" + EscapeSql(poEntity.cUserId) + "'")
            loRtn = loDb.SqlExecNonQuery(lcQuery, loConn, False)
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            ' This cleanup runs on every exit, including the early Exit Try paths inside Try.
            If loConn IsNot Nothing Then
                If loConn.State <> ConnectionState.Closed Then
                    loConn.Close()
                End If
                loConn.Dispose()
                loConn = Nothing
            End If
        End Try

        ' Raised only after Finally has released the connection, so the caller gets the queued
        ' PSCANNOTDELETE or database error without a leaked connection.
        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Loads one membership row by property, department and user, adding the user's name from
    ''' SAM_USER along with the creator and creation date.
    ''' </summary>
    Protected Overrides Function R_Display(ByVal poEntity As GSM00510DTO) As GSM00510DTO
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loRtn As GSM00510DTO = New GSM00510DTO
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            lcQuery = String.Format(" SELECT A.CUSER_ID as cUserId , " +
                      "C.CUSER_NAME as cUserName , " +
                      "A.CCREATE_BY as cCreateBy , " +
                      "A.DCREATE_DATE as dCreateDate" +
                      " FROM GSM_DEPT_USER A (NOLOCK)" +
                      " INNER JOIN SAM_USER C (NOLOCK) ON A.CUSER_ID = C.CUSER_ID" +
                      " WHERE A.CPROPERTY_ID = '" + EscapeSql(poEntity.CPROPERTY_ID) + _
                      "' AND A.CDEPT_CODE = '" + EscapeSql(poEntity.cDeptCode) + _
                      "' AND A.CUSER_ID='" + EscapeSql(poEntity.cUserId) + "'")

            ' FirstOrDefault replaces the empty DTO created above, so the method returns Nothing
            ' when no row matches. Because of the inner join, that also happens when the user ID
            ' has no SAM_USER row.
            loRtn = loDb.SqlExecObjectQuery(Of GSM00510DTO)(lcQuery, loConn, False).FirstOrDefault()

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

        Return loRtn
    End Function

    ''' <summary>
    ''' Inserts a new membership row after two checks run in order: the user must not already belong
    ''' to the department, and the user ID must exist in SAM_USER. Each failed check queues its
    ''' resource error and skips the insert.
    ''' </summary>
    Protected Overrides Sub R_Saving(ByVal poNewEntity As GSM00510DTO, ByVal poCRUDMode As R_Common.eCRUDMode)

        Dim loRtn As Integer
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Dim loCo As New GSM00500DTO
        Try
            lcQuery = String.Format("SELECT TOP 1 1 FROM GSM_DEPT_USER (NOLOCK)" + _
                      " WHERE CPROPERTY_ID = '" + EscapeSql(poNewEntity.CPROPERTY_ID) + _
                      "'  AND CDEPT_CODE = '" + EscapeSql(poNewEntity.cDeptCode) + _
                      "'  AND CUSER_ID = '" + EscapeSql(poNewEntity.cUserId) + "' ")

            ' This lookup runs in every CRUD mode, but only the AddMode branch below acts on it.
            ' In any other mode the method writes nothing.
            loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault()

            ' In AddMode, loRtn = 1 means the same property, department and user triple already
            ' exists, which gives PSUSEREXIST.
            If poCRUDMode = eCRUDMode.AddMode Then
                If loRtn > 0 Then
                    loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class),
                                                "PSUSEREXIST"))
                    Exit Try
                Else
                    lcQuery = String.Format("SELECT TOP 1 1 FROM SAM_USER (NOLOCK)" + _
                                            " WHERE CUSER_ID = '" + EscapeSql(poNewEntity.cUserId) + "'")

                    ' loRtn is reused for the SAM_USER lookup. A 0 here means the user ID is
                    ' unknown and gives PSUSERNOTFOUND.
                    loRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, False).FirstOrDefault()
                    If loRtn = 0 Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class),
                                                "PSUSERNOTFOUND"))
                        Exit Try
                    End If

                    ' The creation date comes from the database server through GETDATE(), not from
                    ' the client clock, and CCREATE_BY is taken from the incoming DTO.
                    lcQuery = String.Format("INSERT INTO GSM_DEPT_USER " + _
                                          "(CPROPERTY_ID," + _
                                          "CDEPT_CODE," + _
                                          "CUSER_ID," + _
                                          "CCREATE_BY," + _
                                          "DCREATE_DATE)" + _
                                          "VALUES ('" + _
                                          EscapeSql(poNewEntity.CPROPERTY_ID) + "','" + _
                                          EscapeSql(poNewEntity.cDeptCode) + "','" + _
                                          EscapeSql(poNewEntity.cUserId) + "','" + _
                                          EscapeSql(poNewEntity.cCreateBy) + "',GETDATE())")

                    loRtn = loDb.SqlExecNonQuery(lcQuery, loConn, False)
                End If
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
        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Returns the departments of one property whose LEVERYONE_FLAG is 0, each with its parent's
    ''' name and a display label built in SQL.
    ''' </summary>
    Public Function getListOfUserDepartment(ByVal poParam As GSM00510DTO) As List(Of GSM00510StreamingDTO)
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loRtn As List(Of GSM00510StreamingDTO)
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            ' The inner join on CPARENT_DEPT drops any department whose parent code has no
            ' GSM_DEPARTMENT row in the same property. cNodeName
            ' example: level 2, code "D01  ", name Sales gives "[2] D01 Sales", because RTRIM
            ' removes the padding from the code.
            lcQuery = String.Format(" SELECT  A.CPROPERTY_ID as CPROPERTY_ID ,A.CPARENT_DEPT as cParentDept  ,C.CDEPT_NAME AS cParentDeptName  ,A.IDEPT_LEVEL as iDeptLevel  ,A.CDEPT_CODE as cDeptCode" + vbTab + "  ,A.CDEPT_NAME as cDeptName  ,('[' + convert(varchar,A.IDEPT_LEVEL) + ']'+ ' ' +  RTRIM(A.CDEPT_CODE) + ' ' + A.CDEPT_NAME) as cNodeName  FROM GSM_DEPARTMENT A (NOLOCK)  INNER JOIN GSM_DEPARTMENT C (NOLOCK) ON A.CPROPERTY_ID = C.CPROPERTY_ID AND A.CPARENT_DEPT = C.CDEPT_CODE  WHERE   A.CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "'  AND A.LEVERYONE_FLAG = 0")

            loRtn = loDb.SqlExecObjectQuery(Of GSM00510StreamingDTO)(lcQuery, loConn, Nothing)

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

        Return loRtn
    End Function

    ''' <summary>
    ''' Returns the current members of one department together with each user's name and position.
    ''' The join to GSM_DEPARTMENT carries the property, department and LEVERYONE_FLAG filters.
    ''' </summary>
    Public Function getListOfUserMultiple(ByVal poParam As GSM00511DTO) As List(Of GSM00511StreamingDTO)
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loRtn As New List(Of GSM00511StreamingDTO)()
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            ' Every row is marked lSelected = 1 and lExist = 1 because all of them are existing
            ' members. A department with LEVERYONE_FLAG set returns no rows, since the join
            ' condition excludes it.
            lcQuery = String.Format("SELECT CAST(1 AS BIT) as lSelected, " +
                                    "cast(1 as bit) as lExist, " +
                                    "A.CUSER_ID as cUserId, " +
                                    "B.CUSER_NAME as cUserName, " +
                                    "B.CPOSITION as cPosition " +
                                    " FROM GSM_DEPT_USER A (NOLOCK) " +
                                    " INNER JOIN SAM_USER B (NOLOCK) ON B.CUSER_ID = A.CUSER_ID  " +
                                    " INNER JOIN GSM_DEPARTMENT C (NOLOCK) ON A.CPROPERTY_ID = C.CPROPERTY_ID  " +
                                    " AND A.CDEPT_CODE = C.CDEPT_CODE " +
                                    " AND A.CPROPERTY_ID = '{0}'  AND A.CDEPT_CODE = '{1}' AND C.LEVERYONE_FLAG = 0 ", _
                                    EscapeSql(poParam.CPROPERTY_ID), EscapeSql(poParam.cDeptCode))

            loRtn = loDb.SqlExecObjectQuery(Of GSM00511StreamingDTO)(lcQuery, loConn, Nothing)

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

        Return loRtn
    End Function

    ''' <summary>
    ''' Lists the other departments of the same property, leaving out the department passed in and
    ''' any with LEVERYONE_FLAG set.
    ''' </summary>
    Public Function getCmbFromDept(ByVal poParam As GSM00511DTO) As List(Of GSM00511StreamingDTO)
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loRtn As New List(Of GSM00511StreamingDTO)()
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            lcQuery = String.Format("SELECT CDEPT_CODE as cDeptCode, CDEPT_NAME as cDeptName " +
                                    "FROM GSM_DEPARTMENT (NOLOCK) " +
                                    "WHERE CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "' " +
                                    "AND CDEPT_CODE <> '" + EscapeSql(poParam.cDeptCode) + "' AND LEVERYONE_FLAG = 0")
            loRtn = loDb.SqlExecObjectQuery(Of GSM00511StreamingDTO)(lcQuery, loConn, Nothing)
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

        Return loRtn
    End Function

    ''' <summary>
    ''' Builds one list for copying users into the department cDeptCode from the department
    ''' cFromDeptCode. Users already in the target come first in the UNION with both flags set to 1.
    ''' Users of the source who are not yet in the target follow with both flags set to 0.
    ''' </summary>
    Public Function getListUserCopyDepartment(ByVal poParam As GSM00511DTO) As List(Of GSM00511StreamingDTO)
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loRtn As List(Of GSM00511StreamingDTO)
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            ' Example: if the target holds U1 and the source holds U1 and U2, the result is U1
            ' (1,1) and U2 (0,0). U1 is not repeated because the NOT IN subquery drops it from the
            ' second part. The final ORDER BY sorts the combined rows by user ID.
            lcQuery = String.Format("SELECT cast(1 as bit) as lSelected, cast(1 as bit) as lExist, A.CUSER_ID as cUserId, C.CUSER_NAME as cUserName  " +
                      "FROM GSM_DEPT_USER A (NOLOCK)  " +
                      "INNER JOIN SAM_USER C (NOLOCK) ON A.CUSER_ID = C.CUSER_ID  " +
                      "WHERE A.CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "'  AND A.CDEPT_CODE = '" + EscapeSql(poParam.cDeptCode) + _
                      "'  UNION  SELECT cast(0 as bit) as lSelected, cast(0 as bit) as lExist, A.CUSER_ID as cUserId, B.CUSER_NAME as cUserName  " +
                      "FROM GSM_DEPT_USER A (NOLOCK)   " +
                      "INNER JOIN SAM_USER B (NOLOCK)  " +
                      "On B.CUSER_ID = A.CUSER_ID And A.CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "'  " +
                      "AND A.CDEPT_CODE = '" + EscapeSql(poParam.cFromDeptCode) + "'  AND A.CUSER_ID NOT IN " +
                      "(SELECT CUSER_ID FROM GSM_DEPT_USER (NOLOCK)   WHERE CPROPERTY_ID = '" + EscapeSql(poParam.CPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(poParam.cDeptCode) + "')  " +
                      "ORDER BY A.CUSER_ID ASC")

            loRtn = loDb.SqlExecObjectQuery(Of GSM00511StreamingDTO)(lcQuery, loConn, Nothing)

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

        Return loRtn
    End Function

    ''' <summary>
    ''' Lists every member of one department with name, creator and creation date, sorted by user
    ''' ID. Members with no SAM_USER row are dropped by the inner join.
    ''' </summary>
    Public Function getListOfUser(ByVal poParam As GSM00510DTO) As List(Of GSM00510StreamingDTO)
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loRtn As List(Of GSM00510StreamingDTO)
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try

            lcQuery = String.Format(" SELECT " + _
                      "A.CUSER_ID as cUserId " + _
                      ", C.CUSER_NAME as cUserName " + _
                      ", A.CCREATE_BY as cCreateBy " + _
                      ", A.DCREATE_DATE as dCreateDate" + _
                      " FROM GSM_DEPT_USER A (NOLOCK)" + _
                      " INNER JOIN SAM_USER C (NOLOCK) ON A.CUSER_ID = C.CUSER_ID" + _
                      " WHERE A.CPROPERTY_ID ='" + EscapeSql(poParam.CPROPERTY_ID) + _
                      "' AND A.CDEPT_CODE = '" + EscapeSql(poParam.cDeptCode) + "' " + _
                      "ORDER BY A.CUSER_ID ASC ")

            loRtn = loDb.SqlExecObjectQuery(Of GSM00510StreamingDTO)(lcQuery, loConn, Nothing)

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

        Return loRtn
    End Function

    ''' <summary>
    ''' Returns every SAM_USER entry as ID and name, sorted by ID, with no filter.
    ''' </summary>
    Public Function getCmbUserId(ByVal poParam As String) As List(Of GSM00510StreamingDTO)
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loEx As New R_Exception
        Dim loConn As DbConnection

        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Dim loRtn As New List(Of GSM00510StreamingDTO)()
        Try
            lcQuery = String.Format("SELECT B.CUSER_ID as cUserId, B.CUSER_NAME as cUserName " +
                                    "FROM SAM_USER B (NOLOCK) ORDER BY CUSER_ID ")

            loRtn = loDb.SqlExecObjectQuery(Of GSM00510StreamingDTO)(lcQuery, loConn, Nothing)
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

        Return loRtn
    End Function

    ''' <summary>
    ''' Replaces the membership of one department with the users in the uploaded list. First it
    ''' checks that every user exists, then it deletes all current rows and inserts one row per list
    ''' entry, and finally it writes a status row through RSP_WriteUploadProcessStatus.
    ''' </summary>
    Public Sub R_BatchProcess(poBatchProcessPar As R_Common.R_BatchProcessPar) Implements R_Common.R_IBatchProcess.R_BatchProcess
        Dim loEx As New R_Exception
        Dim lcQuery As String
        Dim loDb As R_Db
        Dim loConn As DbConnection
        Dim lcCPROPERTY_ID As String
        Dim lcCDEPT_CODE As String
        Dim lcCCREATE_BY As String
        Dim lnIteration As Integer = 0
        Dim llRtn As Integer
        Dim loError As New R_Exception
        Dim lnSuskses As Integer


        loDb = New R_Db()
        loConn = loDb.GetConnection()

        Try
            ' The three keys are matched without regard to case. The cUserId parameter is the user
            ' running the batch and becomes CCREATE_BY on every inserted row, not a member being
            ' added.
            lcCCREATE_BY = poBatchProcessPar.UserParameters.Where(Function(x) x.Key.Equals("cUserId", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault.Value
            lcCPROPERTY_ID = poBatchProcessPar.UserParameters.Where(Function(x) x.Key.Equals("CPROPERTY_ID", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault.Value
            lcCDEPT_CODE = poBatchProcessPar.UserParameters.Where(Function(x) x.Key.Equals("cDeptCode", StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault.Value
            ' BigObject carries the serialized list of GSM00500CommonDTO. Only each entry's
            ' cUserId is read below.
            Dim loListData As List(Of GSM00500CommonDTO) = R_Utility.Deserialize(poBatchProcessPar.BigObject)


            ' TransactionScopeOption.Required joins an ambient transaction if one exists or starts
            ' a new one. Work enlisted in the scope commits only if Complete is called before the
            ' Using block ends.
            Using TransScope As New Transactions.TransactionScope(Transactions.TransactionScopeOption.Required)

                ' This validation pass runs before any delete, so a single unknown user stops the
                ' batch before the department's existing members are touched.
                For Each loData As GSM00500CommonDTO In loListData
                    lcQuery = String.Format("SELECT TOP 1 1 FROM SAM_USER A(NOLOCK) WHERE A.CUSER_ID='" + EscapeSql(loData.cUserId) + "'")
                    llRtn = loDb.SqlExecObjectQuery(Of Integer)(lcQuery, loConn, Nothing).FirstOrDefault
                    If llRtn = 0 Then
                        loEx.Add(R_Utility.R_GetError(GetType(Resources_Dummy_Class), "PSUSERNOTFOUND"))

                        ' On the first unknown user, a status row is written with 9 as the last
                        ' argument, whereas the success path below passes 1 there.
                        lcQuery = String.Format("EXEC RSP_WriteUploadProcessStatus '{0}','{1}','{2}',{3},'{4}',{5}",
                                    EscapeSql(Convert.ToString(poBatchProcessPar.Key.COMPANY_ID)), EscapeSql(Convert.ToString(poBatchProcessPar.Key.USER_ID)), _
                                    EscapeSql(Convert.ToString(poBatchProcessPar.Key.KEY_GUID)), 1, String.Format("Process Complete"), 9)

                        loDb.SqlExecNonQuery(lcQuery, loConn, Nothing)

                        ' Complete is called so the status row is kept. Exit Try then leaves the
                        ' Using block, skipping the delete and inserts, and the queued
                        ' PSUSERNOTFOUND is raised at the end.
                        TransScope.Complete()
                        Exit Try
                    End If
                Next

                ' Clears every existing member of the department before inserting the list, so the
                ' list becomes the whole membership. With an empty list, the validation loop does
                ' nothing, this DELETE empties the department, and no rows are inserted.
                lcQuery = String.Format("DELETE GSM_DEPT_USER WHERE CPROPERTY_ID = '" + EscapeSql(lcCPROPERTY_ID) + "' AND CDEPT_CODE = '" + EscapeSql(lcCDEPT_CODE) + "'")
                loDb.SqlExecNonQuery(lcQuery, loConn, Nothing)
                For Each loData As GSM00500CommonDTO In loListData
                    lcQuery = String.Format("INSERT INTO GSM_DEPT_USER (CPROPERTY_ID, CDEPT_CODE, CUSER_ID, CCREATE_BY, DCREATE_DATE) " + _
                      "VALUES ('" + EscapeSql(lcCPROPERTY_ID) + "', '" + EscapeSql(lcCDEPT_CODE) + "', '" + EscapeSql(loData.cUserId) + "', '" + EscapeSql(lcCCREATE_BY) + "', GETDATE())")
                    loDb.SqlExecNonQuery(lcQuery, loConn, Nothing)
                Next


                ' Written only after all inserts have run, with 1 as the last argument.
                lcQuery = String.Format("EXEC RSP_WriteUploadProcessStatus '{0}','{1}','{2}',{3},'{4}',{5}",
                                        EscapeSql(Convert.ToString(poBatchProcessPar.Key.COMPANY_ID)), EscapeSql(Convert.ToString(poBatchProcessPar.Key.USER_ID)), _
                                        EscapeSql(Convert.ToString(poBatchProcessPar.Key.KEY_GUID)), 1, String.Format("Process Complete"), 1)

                loDb.SqlExecNonQuery(lcQuery, loConn, Nothing)

                ' Reached only when every statement above succeeded. An exception before this line
                ' skips Complete, so enlisted work is not committed when the scope is disposed.
                TransScope.Complete()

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

        ' Raises either the PSUSERNOTFOUND error from the validation pass or any caught database
        ' error, after the connection has been closed in Finally.
        loEx.ThrowExceptionIfErrors()
    End Sub

End Class
