Imports System.IO
Imports System.ServiceModel
Imports R_Common
Imports R_FrontEnd
Imports Xunit

''' <summary>Starts the application-server stand-in in this process on the port the config's Helper URL names.</summary>
Public Class HostFixture
    Implements IDisposable

    ''' <summary>
    ''' The host starts when the fixture is built. Xunit builds it once for the test class and
    ''' disposes it afterwards. Its base address is the one the client URL is checked against below.
    ''' </summary>
    Private ReadOnly _oHosts As List(Of ServiceHost) = AppServerHost.Program.R_StartServices("http://127.0.0.1:8749/")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing every host frees port 8749.
        _oHosts.ForEach(Sub(loHost) loHost.Close())
    End Sub
End Class

''' <summary>
''' A program started by the launcher loads a module's class on demand (the launcher's remote location is the
''' Remote folder beside the tests, delivering R_Storage.dll), builds service clients from the configured names, and
''' offers the date formats R_DateTimeFormat lists.
''' </summary>
Public Class DeployAndServiceTests
    Implements IClassFixture(Of HostFixture)

    Private Shared ReadOnly _cAppPath As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Sub _StartFromLauncher()
        ' Each test rewrites the launcher's module list so that it names R_Storage.dll only,
        ' ending in a line feed. This runs before the launcher initialisation reads it.
        File.WriteAllText(Path.Combine(_cAppPath, "Remote", "modules.txt"), "R_Storage.dll" & vbLf)
        R_DeployUtility.R_InitFromLauncher(Path.Combine(_cAppPath, "Remote"), "modules.txt")
    End Sub

    <Fact>
    Public Sub ModuleClassLoadedOnDemand_ClientReachesConfiguredServiceUrl_FormatsListed()
        ' The local copy is removed so that the load has to bring R_Storage.dll from the Remote
        ' folder. The check after the load then proves the file was delivered.
        File.Delete(Path.Combine(_cAppPath, "R_Storage.dll"))
        _StartFromLauncher()
        ' The object name is given in lower case, yet the type loaded is
        ' R_StorageCommon.R_AddParameter, so class names are matched without regard to case.
        Dim loLoaded As Object = R_DeployUtility.R_DynamicLoadObject("R_Storage", "R_StorageCommon", "r_addparameter")
        Assert.Equal("R_StorageCommon.R_AddParameter", loLoaded.GetType().FullName)
        Assert.True(File.Exists(Path.Combine(_cAppPath, "R_Storage.dll")))

        Dim loClient = R_ServiceClientWrapper.R_GetServiceClient(Of IR_LicenseActivationService, R_LicenseActivationServiceClient)(e_ServiceClientType.RegularService, "Helper/R_LicenseActivationService.svc")
        ' The relative service path is appended to the configured base address, giving the full
        ' address.
        Assert.Equal("http://127.0.0.1:8749/Helper/R_LicenseActivationService.svc", loClient.Endpoint.Address.Uri.ToString())
        ' The service's fault arrives as a typed FaultException whose detail lists
        ' R_ServiceExceptions.
        Dim loFault = Assert.Throws(Of FaultException(Of R_ServiceExceptions))(Sub() loClient.Svc_R_CheckLicense(New R_LicenseActivationDTO With {.CAPPLICATION_ID = "GS", .CCOMPANY_ID = "C1"}))
        Assert.Equal("The licence of application GS for company C1 is refused.", loFault.Detail.Exceptions.Single().ErrDescp)

        ' Every listed date format writes a date it reads back.
        Dim ldDate As New Date(2024, 4, 5)
        Assert.All(R_DateTimeFormat.R_GetAvailableShortDateFormat().Concat(R_DateTimeFormat.R_GetAvailableLongDateFormat()),
                   Sub(f) Assert.Equal(ldDate, Date.ParseExact(ldDate.ToString(f.OFORMAT, Globalization.CultureInfo.InvariantCulture), f.OFORMAT, Globalization.CultureInfo.InvariantCulture)))
    End Sub

    <Fact>
    Public Sub UnknownClass_And_ModuleTheLauncherDoesNotDeliver_AreErrors()
        _StartFromLauncher()
        ' The module exists but has no such class, which gives efc002.
        Dim loEx = Assert.Throws(Of R_Exception)(Sub() R_DeployUtility.R_DynamicLoadObject("R_Common", pcObjectName:="R_Missing"))
        Assert.Equal("efc002", loEx.ErrorList.Single().ErrNo)
        ' GSM00599Front is not in modules.txt, which gives efc003. The file name appears in
        ' brackets in the description.
        loEx = Assert.Throws(Of R_Exception)(Sub() R_DeployUtility.R_DynamicLoadObject("GSM00599Front"))
        Assert.Equal("efc003", loEx.ErrorList.Single().ErrNo)
        Assert.Contains("[GSM00599Front.dll]", loEx.ErrorList.Single().ErrDescp)
    End Sub

    <Fact>
    Public Sub ServiceUrlKey_ExceptionByServiceFile_ThenByServiceName_ThenByModule_ElseDefault()
        ' The inputs cover the lookup order one step each. GSM00500.svc/Streaming maps to its
        ' service file, ignoring the path after .svc. GSM00510.svc maps to its service name.
        ' GSM00520.svc falls back to its module prefix GS. BPM00200.svc has none of these and gets
        ' the default.
        Assert.Equal({"R_GSM00500ServiceUrl", "R_GSM00510ServiceUrl", "R_GSServiceUrl", "R_DefaultServiceUrl"},
                     {"GSM00500.svc/Streaming", "GSM00510.svc", "GSM00520.svc", "BPM00200.svc"}.Select(AddressOf R_FrontConfig.R_GetURLConfigName))
    End Sub
End Class
