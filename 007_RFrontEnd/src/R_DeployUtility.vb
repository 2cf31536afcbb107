' Loads a class from a named DLL at run time and creates an instance of it, downloading the DLL
' first when the program was started from the launcher. R_InitFromLauncher must run before any
' load that needs a download, because it prepares the INI data and sets the shared
' R_GlobalVar.__IsRunFromLauncher flag that R_DynamicLoadObject checks. Both public methods
' collect failures in an R_Exception and throw them together at the end.
Imports R_Common
Imports System.IO
Imports System.Reflection

Public Class R_DeployUtility
    ''' <summary>
    ''' The launcher flag is set only when PrepareINIFile completes without throwing; any error is
    ''' collected and rethrown after the Try.
    ''' </summary>
    Public Shared Sub R_InitFromLauncher(pcRemoteUrl As String, pcInfoFileName As String)
        Dim loEx As New R_Exception()
        Try
            R_Deployment.R_Download.PrepareINIFile(pcRemoteUrl, pcInfoFileName, "")

            R_GlobalVar.__IsRunFromLauncher = True

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' The namespace defaults to the DLL name and the class name defaults to the namespace, so
    ''' pcDllName "Foo" with no other arguments looks up type "Foo.Foo", ignoring case.
    ''' </summary>
    Public Shared Function R_DynamicLoadObject(pcDllName As String, Optional pcNameSpace As String = Nothing, _
                                               Optional pcObjectName As String = Nothing, Optional paParameters() As Object = Nothing) As Object
        Dim loReturn As Object = Nothing
        Dim loEx As R_Exception = New R_Common.R_Exception
        Dim lcAssemblyPath As String
        Dim loAsm As Assembly
        Dim loType As Type
        Dim lcNameSpace As String
        Dim lcObjectName As String

        Try
            If String.IsNullOrEmpty(pcNameSpace) = True Then
                lcNameSpace = pcDllName.Trim()
            Else
                lcNameSpace = pcNameSpace.Trim()
            End If

            If String.IsNullOrEmpty(pcObjectName) = True Then
                lcObjectName = lcNameSpace
            Else
                lcObjectName = pcObjectName.Trim()
            End If

            '1. check apakah assembly udah di load atau belum 
            loAsm = GetAssemblyFromDomain(pcDllName.Trim())

            '2. load assembly apabila belum ada
            If loAsm Is Nothing Then
                '2.A Download delivery first
                If R_GlobalVar.__IsRunFromLauncher Then
                    ' Only launcher runs fetch the file on demand; other runs expect the DLL to be
                    ' in the application path already.
                    R_Deployment.R_Download.DownloadOnDemandFile(pcDllName.Trim + ".dll", "", "")
                End If

                '2.B load dll
                lcAssemblyPath = R_Deployment.R_Download.GetAppPath() + pcDllName.Trim + ".dll"
                ' If the file is missing, error EFC003 is recorded and Exit Try skips creating the
                ' instance, so the method throws.
                If File.Exists(lcAssemblyPath) Then
                    loAsm = Assembly.LoadFrom(lcAssemblyPath)
                Else
                    loEx.Add(R_ExternalException.R_GetClassError("EFC003", "", "", "[" + pcDllName.Trim() + ".dll]"))
                    Exit Try
                End If
            End If

            '3. instantiate object-nya
            loType = loAsm.GetType(lcNameSpace + "." + lcObjectName, False, True)

            If loType Is Nothing Then
                loEx.Add(R_ExternalException.R_GetClassError("EFC002", "", "", "[" + lcNameSpace + "." + lcObjectName + "]"))
                Exit Try
            End If

            ' With paParameters Nothing, the parameterless constructor is used.
            loReturn = Activator.CreateInstance(loType, paParameters)
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()

        Return loReturn
    End Function

    Private Shared Function GetAssemblyFromDomain(pcAssemblyName As String) As Assembly
        'sebenarnya assembly name dan file name-nya sama, kalo case sensitilve gini, masalah.

        Dim loAsm As Assembly = Nothing
        Dim loApdomAsm As IEnumerable(Of Assembly)

        ' Assemblies already in the domain are matched by simple name, ignoring case, and the
        ' first match is used.
        loApdomAsm = From x As Assembly In AppDomain.CurrentDomain.GetAssemblies() _
                     Where x.GetName().Name.Equals(pcAssemblyName.Trim(), StringComparison.InvariantCultureIgnoreCase) _
                     Select x
        loAsm = loApdomAsm.FirstOrDefault()

        Return loAsm
    End Function
End Class
