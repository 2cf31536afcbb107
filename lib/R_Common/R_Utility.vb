Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.Serialization
Imports System.Security.Cryptography
Imports System.ServiceModel.Configuration
Imports System.ServiceModel.Description
Imports System.Text

''' <summary>
''' Shared helpers of the framework: resource texts and errors, object serialization, files,
''' password hashes and WCF endpoint behaviors.
''' </summary>
Public NotInheritable Class R_Utility

    ''' <summary>Set by _GetProperBehavior: True while a designer, not the application, runs the code.</summary>
    Private Shared _lDesignMode As Boolean

    Private Sub New()
    End Sub

#Region "Resources"
    ''' <summary>
    ''' Reads a text of the resource set pcResourceName embedded in the assembly of poType (the
    ''' manifest name is "assembly name.pcResourceName"). A Nothing culture means the current UI
    ''' culture; a missing key gives Nothing.
    ''' </summary>
    Public Shared Function R_GetMessage(ByVal poType As Type, ByVal pcResourceId As String, ByVal poCulture As CultureInfo, ByVal pcResourceName As String) As String
        Return _GetText(poType.Assembly, pcResourceId, poCulture, pcResourceName)
    End Function

    ''' <summary>
    ''' As the Type form, for the assembly named pcAssemblyName. Unless plRaiseError is True, a
    ''' missing assembly, resource set or key gives an empty string instead of an error.
    ''' </summary>
    Public Shared Function R_GetMessage(ByVal pcAssemblyName As String, ByVal pcResourceId As String, ByVal poCulture As CultureInfo, ByVal pcResourceName As String, ByVal plRaiseError As Boolean) As String
        Try
            Return If(_GetText(Assembly.Load(pcAssemblyName), pcResourceId, poCulture, pcResourceName), "")
        Catch ex As Exception When Not plRaiseError
            Return ""
        End Try
    End Function

    Private Shared Function _GetText(ByVal poAssembly As Assembly, ByVal pcResourceId As String, ByVal poCulture As CultureInfo, ByVal pcResourceName As String) As String
        Dim loManager As New ResourceManager(poAssembly.GetName().Name & "." & pcResourceName, poAssembly)
        Return loManager.GetString(pcResourceId, poCulture)
    End Function

    ''' <summary>
    ''' The error pcErrNo with its text from the resource set "assembly name_msgrsc" of the
    ''' assembly of poType, e.g. GSM00500BackResources_msgrsc.
    ''' </summary>
    Public Shared Function R_GetError(ByVal poType As Type, ByVal pcErrNo As String) As R_Error
        Return New R_Error(pcErrNo, R_GetMessage(poType, pcErrNo, Nothing, poType.Assembly.GetName().Name & "_msgrsc"))
    End Function
#End Region

#Region "Serialization"
    ''' <summary>
    ''' The bytes of an object graph, with its types, for Deserialize.
    ''' </summary>
    Public Shared Function Serialize(ByVal poObject As Object) As Byte()
        Using loStream As New MemoryStream()
            Dim loSerializer As New NetDataContractSerializer()
            loSerializer.Serialize(loStream, poObject)
            Return loStream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Serializes the object into the temporary file pcFilePath, reads it back in chunks of
    ''' piChunkSize bytes (the last one shorter) and deletes the file.
    ''' </summary>
    Public Shared Function Serialize(ByVal poObject As Object, ByVal pcFilePath As String, ByVal piChunkSize As Integer) As List(Of Byte())
        Dim loChunks As New List(Of Byte())
        Dim lbBuffer(piChunkSize - 1) As Byte
        Dim liRead As Integer

        Using loFile As New FileStream(pcFilePath, FileMode.Create, FileAccess.ReadWrite, FileShare.None, 4096, FileOptions.DeleteOnClose)
            Dim loSerializer As New NetDataContractSerializer()
            loSerializer.Serialize(loFile, poObject)
            loFile.Position = 0
            liRead = loFile.Read(lbBuffer, 0, piChunkSize)
            While liRead > 0
                loChunks.Add(lbBuffer.Take(liRead).ToArray())
                liRead = loFile.Read(lbBuffer, 0, piChunkSize)
            End While
        End Using
        Return loChunks
    End Function

    Public Shared Function Deserialize(ByVal pbData As Byte()) As Object
        Using loStream As New MemoryStream(pbData)
            Dim loSerializer As New NetDataContractSerializer()
            Return loSerializer.Deserialize(loStream)
        End Using
    End Function

    ''' <summary>
    ''' A deep copy of the object, so that changes to it do not reach the original.
    ''' </summary>
    Public Shared Function Clone(ByVal poObject As Object) As Object
        Return Deserialize(Serialize(poObject))
    End Function
#End Region

#Region "Text and files"
    Public Shared Function GetByteFromFile(ByVal pcFilePath As String) As Byte()
        Return File.ReadAllBytes(pcFilePath)
    End Function

    ''' <summary>
    ''' Base64 SHA-256 of the lower-cased user id followed by the password, so equal passwords of
    ''' two users give different hashes and the user id's case does not matter.
    ''' </summary>
    Public Shared Function HashPassword(ByVal pcPassword As String, ByVal pcUserId As String) As String
        Using loSha As SHA256 = SHA256.Create()
            Return Convert.ToBase64String(loSha.ComputeHash(Encoding.UTF8.GetBytes(pcUserId.ToLowerInvariant() & pcPassword)))
        End Using
    End Function

    Public Shared Function R_IsAscii(ByVal pcText As String) As Boolean
        Return pcText.All(Function(x) AscW(x) < 128)
    End Function
#End Region

#Region "WCF behaviors"
    ''' <summary>
    ''' Records whether a designer is running the code; at design time the application's endpoint
    ''' behaviors are not used (its configuration is not there).
    ''' </summary>
    Public Shared Sub _GetProperBehavior(ByVal plDesignMode As Boolean)
        _lDesignMode = plDesignMode
    End Sub

    ''' <summary>
    ''' The behaviors of the endpoint behavior pcConfigName under
    ''' system.serviceModel/behaviors/endpointBehaviors; empty when it is not configured or at
    ''' design time.
    ''' </summary>
    Public Shared Function _GetEndPointBehavior(ByVal pcConfigName As String) As List(Of IEndpointBehavior)
        Dim loResult As New List(Of IEndpointBehavior)
        Dim loSection As BehaviorsSection = TryCast(ConfigurationManager.GetSection("system.serviceModel/behaviors"), BehaviorsSection)

        If _lDesignMode OrElse loSection Is Nothing OrElse Not loSection.EndpointBehaviors.ContainsKey(pcConfigName) Then
            Return loResult
        End If
        ' CreateBehavior is not public, so each configured element is asked for its behavior
        ' through reflection.
        Dim loCreate As MethodInfo = GetType(BehaviorExtensionElement).GetMethod("CreateBehavior", BindingFlags.Instance Or BindingFlags.NonPublic)
        For Each loElement As BehaviorExtensionElement In loSection.EndpointBehaviors(pcConfigName)
            loResult.Add(DirectCast(loCreate.Invoke(loElement, Nothing), IEndpointBehavior))
        Next
        Return loResult
    End Function
#End Region

End Class
