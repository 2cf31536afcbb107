Imports System.Configuration
Imports System.Data.Common
Imports System.IO
Imports R_BackEnd
Imports R_Common
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests' database: made anew from db/ by the SQL Server stand-in at the first test of a run
''' and filled once with fixed rows. Each group of tests works in its own property (P01 read-only
''' departments, P02 department changes, P05 read-only members, P06 member changes, P07 uploads,
''' P09 first-time set-up), so no test sees another's writes.
''' </summary>
Public Module TestDatabase

    ''' <summary>
    ''' A module-level flag shared by every test class in the assembly. Test parallelization is
    ''' switched off, so two tests never seed at the same time.
    ''' </summary>
    Private _lReady As Boolean

    ''' <summary>
    ''' Column order is property, code, name, parent, level, everyone flag, active flag. Roots have
    ''' an empty parent and level 0.
    ''' </summary>
    Private Const C_DEPARTMENT As String = "INSERT INTO GSM_DEPARTMENT (CPROPERTY_ID, CDEPT_CODE, CDEPT_NAME, CPARENT_DEPT, IDEPT_LEVEL, LEVERYONE_FLAG, LACTIVE_FLAG) VALUES "
    ''' <summary>
    ''' The creation date is set by the server through GETDATE() in each row.
    ''' </summary>
    Private Const C_MEMBER As String = "INSERT INTO GSM_DEPT_USER (CPROPERTY_ID, CDEPT_CODE, CUSER_ID, CCREATE_BY, DCREATE_DATE) VALUES "

    ''' <summary>
    ''' The statements run in this order on one connection. The P00 rows reuse the codes FIN and R05
    ''' from P01 and P05, so a lookup that ignored the property would pick up the wrong rows.
    ''' </summary>
    Private ReadOnly _aSeed As String() = {
        "INSERT INTO SAM_USER (CUSER_ID, CUSER_NAME, CPOSITION) VALUES ('U01', 'Alice', 'Manager')",
        "INSERT INTO SAM_USER (CUSER_ID, CUSER_NAME, CPOSITION) VALUES ('U02', 'Bob', 'Clerk')",
        "INSERT INTO SAM_USER (CUSER_ID, CUSER_NAME, CPOSITION) VALUES ('U03', 'Carol', 'Staff')",
        "INSERT INTO GSM_PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('C01', 'P01', 'Tower One')",
        "INSERT INTO GSM_PROPERTY (CCOMPANY_ID, CPROPERTY_ID, CPROPERTY_NAME) VALUES ('C01', 'P02', 'Tower Two')",
        "INSERT INTO GSM_PROPERTY_USER (CCOMPANY_ID, CPROPERTY_ID, CUSER_ID) VALUES ('C01', 'P01', 'U01')",
        "INSERT INTO GSM_PROPERTY_USER (CCOMPANY_ID, CPROPERTY_ID, CUSER_ID) VALUES ('C01', 'P02', 'U02')",
        "INSERT INTO GSM_CENTER (CPROPERTY_ID, CCENTER_CODE, CCENTER_NAME, LACTIVE_FLAG) VALUES ('P01', 'CT1', 'Main Center', 1)",
        "INSERT INTO GSM_CENTER (CPROPERTY_ID, CCENTER_CODE, CCENTER_NAME, LACTIVE_FLAG) VALUES ('P01', 'CT2', 'Old Center', 0)",
        C_DEPARTMENT & "('P00', 'FIN', 'Finance Elsewhere', '', 1, 0, 1)",
        C_DEPARTMENT & "('P00', 'R05', 'Root Elsewhere', '', 0, 1, 1)",
        C_DEPARTMENT & "('P01', 'R01', 'All Departments', '', 0, 1, 1)",
        C_DEPARTMENT & "('P01', 'FIN', 'Finance', 'R01', 1, 0, 1)",
        C_DEPARTMENT & "('P01', 'ACC', 'Accounting', 'FIN', 2, 0, 1)",
        C_DEPARTMENT & "('P01', 'HR', 'Human Resources', 'R01', 1, 0, 0)",
        C_DEPARTMENT & "('P02', 'R02', 'Root Two', '', 0, 1, 1)",
        C_DEPARTMENT & "('P02', 'D1', 'One', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'DE', 'Edit Me', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'DD', 'Delete Me', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'DA', 'Activate Me', 'R02', 1, 0, 0)",
        C_DEPARTMENT & "('P02', 'DP', 'Parent', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'DPC', 'Child', 'DP', 2, 0, 1)",
        C_DEPARTMENT & "('P02', 'DI', 'Inactive Parent', 'R02', 1, 0, 0)",
        C_DEPARTMENT & "('P02', 'DIC', 'Inactive Child', 'DI', 2, 0, 0)",
        C_DEPARTMENT & "('P02', 'M1', 'Move Target', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'M2', 'Move Source', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'M2C', 'Moving', 'M2', 2, 0, 1)",
        C_DEPARTMENT & "('P02', 'UN', 'Used By Number', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'UA', 'Used By Approval', 'R02', 1, 0, 1)",
        C_DEPARTMENT & "('P02', 'UT', 'Used By Transaction', 'R02', 1, 0, 1)",
        "INSERT INTO GSM_TRANSACTION_NUMBER (CPROPERTY_ID, CTRANS_CODE, CDEPT_CODE) VALUES ('P02', 'T1', 'UN')",
        "INSERT INTO GSM_TRANSACTION_APPROVAL (CPROPERTY_ID, CTRANS_CODE, CDEPT_CODE) VALUES ('P02', 'T1', 'UA')",
        "INSERT INTO GSM_TRANSACTION_DEPARTMENT (CPROPERTY_ID, CTRANS_CODE, CDEPT_CODE) VALUES ('P02', 'T1', 'UT')",
        C_DEPARTMENT & "('P05', 'R05', 'All Five', '', 0, 1, 1)",
        C_DEPARTMENT & "('P05', 'SAL', 'Sales', 'R05', 1, 0, 1)",
        C_DEPARTMENT & "('P05', 'MKT', 'Marketing', 'R05', 1, 0, 1)",
        C_DEPARTMENT & "('P05', 'PUB', 'Public', 'R05', 1, 1, 1)",
        C_MEMBER & "('P05', 'SAL', 'U01', 'U01', GETDATE())",
        C_MEMBER & "('P05', 'SAL', 'U02', 'U01', GETDATE())",
        C_MEMBER & "('P05', 'MKT', 'U02', 'U01', GETDATE())",
        C_MEMBER & "('P05', 'MKT', 'U03', 'U01', GETDATE())",
        C_DEPARTMENT & "('P06', 'R06', 'All Six', '', 0, 1, 1)",
        C_DEPARTMENT & "('P06', 'ADDD', 'Add Here', 'R06', 1, 0, 1)",
        C_DEPARTMENT & "('P06', 'DELD', 'Delete Here', 'R06', 1, 0, 1)",
        C_DEPARTMENT & "('P06', 'BAT', 'Batch', 'R06', 1, 0, 1)",
        C_DEPARTMENT & "('P06', 'BAT2', 'Batch Two', 'R06', 1, 0, 1)",
        C_MEMBER & "('P06', 'ADDD', 'U01', 'U01', GETDATE())",
        C_MEMBER & "('P06', 'DELD', 'U03', 'U01', GETDATE())",
        C_MEMBER & "('P06', 'BAT', 'U01', 'U01', GETDATE())",
        C_MEMBER & "('P06', 'BAT2', 'U01', 'U01', GETDATE())",
        C_DEPARTMENT & "('P07', 'R07', 'All Seven', '', 0, 1, 1)",
        C_DEPARTMENT & "('P07', 'EX1', 'Existing', 'R07', 1, 0, 1)"
    }

    ''' <summary>
    ''' Runs once per test run: works in the test assembly's folder (the connection string's
    ''' paths are relative to it), drops the old database file and fills the new one.
    ''' </summary>
    Public Sub EnsureReady()
        ' Later calls return at once, so the seed rows are inserted only once per run.
        If _lReady Then
            Return
        End If
        ' The Data Source path in the connection string is relative, so the current directory must
        ' be the test assembly's folder before the file is deleted or opened.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim loBuilder As New DbConnectionStringBuilder() With {.ConnectionString = ConfigurationManager.ConnectionStrings("R_DefaultConnectionString").ConnectionString}
        ' File.Delete does nothing when the file is not there, so a first run with no database
        ' file goes on normally.
        File.Delete(CStr(loBuilder("Data Source")))

        Dim loDb As New R_Db
        ' All seed statements share this one connection.
        Using loConn As DbConnection = loDb.GetConnection()
            For Each lcStatement As String In _aSeed
                loDb.SqlExecNonQuery(lcStatement, loConn, False)
            Next
        End Using
        ' Set only after every statement has run. If one fails, the next test starts again by
        ' deleting the file.
        _lReady = True
    End Sub

    ''' <summary>Reads rows of a fixed query, to check what a call stored.</summary>
    Public Function Query(Of T)(ByVal pcQuery As String) As List(Of T)
        ' Each query opens its own connection. T is the type of the single column read, such as
        ' String or Integer.
        Dim loDb As New R_Db
        Using loConn As DbConnection = loDb.GetConnection()
            Return loDb.SqlExecObjectQuery(Of T)(pcQuery, loConn, False)
        End Using
    End Function

    ''' <summary>The call must be refused with exactly the error pcErrNo and its message text.</summary>
    Public Sub AssertRefused(ByVal pcErrNo As String, ByVal poCall As Action)
        ' xUnit's Assert.Throws needs exactly R_Exception, not a type derived from it. Single()
        ' fails unless the error list holds exactly one error.
        Dim loEx As R_Exception = Assert.Throws(Of R_Exception)(poCall)
        Assert.Equal(pcErrNo, loEx.ErrorList.Single().ErrNo)
        ' The error must also carry a description, not just a number.
        Assert.False(String.IsNullOrEmpty(loEx.ErrorList.Single().ErrDescp))
    End Sub
End Module
