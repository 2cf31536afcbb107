Imports System.IO
Imports System.ServiceModel
Imports R_BackEnd
Imports R_Common
Imports R_FrontEnd
Imports GSM00500Common
Imports GSM00500Back

<Assembly: Runtime.CompilerServices.InternalsVisibleTo("RFrontEnd.Example.Tests")>

''' <summary>
''' Start of the example program of the front-end library: the application-server stand-in in this process, the
''' example's data, the session settings of a logged-in user (through R_IGlobalVarInitiator), then the host form.
''' </summary>
Public Module Program

    Public Const C_CompanyId As String = "C01"
    Public Const C_UserId As String = "U01"

    Public Sub Main()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        R_Start()
        Application.Run(New MainForm)
    End Sub

    ''' <summary>
    ''' Everything before the first form: starts the host on R_DefaultServiceUrl, fills a new database with the
    ''' example's rows and sets the session. Returns the host's services (Close them to stop).
    ''' </summary>
    Public Function R_Start() As List(Of ServiceHost)
        Dim loHosts As List(Of ServiceHost) = AppServerHost.Program.R_StartServices(R_GlobalVar.R_GetServiceUrl())
        R_PrepareData()

        With CType(New R_GlobalVar, R_IGlobalVarInitiator)
            .Set_CultureUI(eCulture.English)
            .Set_CompId(C_CompanyId)
            .Set_UserId(C_UserId)
            .Set_UserName("Alice")
            .Set_ComputerId()
            .Set_TemporaryPath(Path.Combine(Path.GetTempPath(), "R_FrontEndExample"))
            .Set_ChunkSize(64)
            .Set_MenuProgramAccessDTOList(New List(Of R_ProgramAccessDTO) From {
                New R_ProgramAccessDTO With {.CCOMPANY_ID = C_CompanyId, .CMENU_ID = "GS", .CPROGRAM_ID = "GSM00500",
                                             .CACCESS_ID = "A,U,D,P,V", .CPROGRAM_NAME = "Departments", .CTOOL_TIP = "GSM00500 - Departments"}})
        End With
        Return loHosts
    End Function

    ''' <summary>
    ''' On a database without departments of the company: its root department (GSM00500Cls.InitializeDepartment),
    ''' then the rows of ExampleData.sql (users, two departments, one member).
    ''' </summary>
    Private Sub R_PrepareData()
        Dim loCls As New GSM00500Cls
        If loCls.getListOfDepartments(New GSM00500DTO With {.CPROPERTY_ID = C_CompanyId, .lActiveFlag = True}).Count > 0 Then
            Return
        End If
        loCls.InitializeDepartment(C_CompanyId, C_UserId)

        Dim loDb As New R_Db
        Using loConn As Common.DbConnection = loDb.GetConnection()
            For Each lcStatement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExampleData.sql"))
                loDb.SqlExecNonQuery(lcStatement, loConn, False)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Locks or unlocks a screen's record on the application server (R_LockingClient): the table is the record's
    ''' type, the key its company, department and (for a member) user. True when the server granted it.
    ''' </summary>
    Public Function R_LockUnlockRecord(ByVal peLockUnlock As R_eLockUnlock, ByVal poEntity As Object) As Boolean
        Dim lcTable As String = poEntity.GetType().Name
        Dim lcKey As String = String.Join("|", poEntity.CPROPERTY_ID, poEntity.cDeptCode, If(TypeOf poEntity Is GSM00510DTO, poEntity.cUserId, ""))

        If peLockUnlock = R_eLockUnlock.Lock Then
            Return R_LockingClient.R_Lock(New R_LockPar With {.CTABLE_NAME = lcTable, .CKEY_VALUE = lcKey}).IsSuccess
        End If
        Return R_LockingClient.R_Unlock(New R_UnlockPar With {.CTABLE_NAME = lcTable, .CKEY_VALUE = lcKey}).IsSuccess
    End Function

    ''' <summary>A text column of a screen's grid on the field pcField; plAdd: typed in on the new row.</summary>
    Public Function R_TextColumn(ByVal pcField As String, ByVal pcHeader As String, ByVal plAdd As Boolean) As R_GridViewTextBoxColumn
        Return New R_GridViewTextBoxColumn With {.Name = pcField, .FieldName = pcField, .HeaderText = pcHeader, .R_EnableADD = plAdd, .Width = 160}
    End Function

End Module

''' <summary>
''' One program of the user's menu access list, with the members R_RunProg reads (CACCESS_ID: the letters A, U, D,
''' P, V).
''' </summary>
Public Class R_ProgramAccessDTO
    Public Property CCOMPANY_ID As String
    Public Property CMENU_ID As String
    Public Property CPROGRAM_ID As String
    Public Property CACCESS_ID As String
    Public Property CPROGRAM_NAME As String
    Public Property CTOOL_TIP As String
End Class
