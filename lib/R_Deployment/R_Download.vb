Imports System.IO
Imports System.Net
Imports R_Common

''' <summary>
''' Download on demand for programs started by the launcher. The launcher names a remote location (a
''' folder, a file:// or an http:// address) and an info file there that lists the files it delivers,
''' one name a line. PrepareINIFile records the location and the list in an INI file in the
''' application folder; DownloadOnDemandFile copies a listed file from the location into that folder.
''' </summary>
Public NotInheritable Class R_Download

    Private Const C_DefaultIniFileName As String = "R_Deployment.ini"
    Private Const C_RemoteUrlKey As String = "RemoteUrl="
    Private Const C_FilesSection As String = "[Files]"

    Private Sub New()
    End Sub

#Region "Public methods"
    ''' <summary>
    ''' Reads the info file pcInfoFileName at pcRemoteUrl and writes the INI file pcIniFileName (empty:
    ''' R_Deployment.ini) in the application folder: the remote location, then the delivered files.
    ''' </summary>
    Public Shared Sub PrepareINIFile(ByVal pcRemoteUrl As String, ByVal pcInfoFileName As String, ByVal pcIniFileName As String)
        Dim loEx As New R_Exception()
        Dim lcFiles As IEnumerable(Of String)

        Try
            Using loClient As New WebClient()
                lcFiles = loClient.DownloadString(_RemoteUri(pcRemoteUrl, pcInfoFileName)).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim())
            End Using
            File.WriteAllLines(_IniPath(pcIniFileName), {"[Deployment]", C_RemoteUrlKey & pcRemoteUrl.Trim(), C_FilesSection}.Concat(lcFiles.Where(Function(x) x <> "")))
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' Copies pcFileName from pcRemoteUrl (empty: the location in the INI file pcIniFileName) into the
    ''' application folder, replacing the copy there. A file the INI file does not list is not
    ''' delivered and is left as it is.
    ''' </summary>
    Public Shared Sub DownloadOnDemandFile(ByVal pcFileName As String, ByVal pcRemoteUrl As String, ByVal pcIniFileName As String)
        Dim loEx As New R_Exception()
        Dim lcLines As String()
        Dim lcRemoteUrl As String = pcRemoteUrl

        Try
            lcLines = File.ReadAllLines(_IniPath(pcIniFileName))
            If String.IsNullOrWhiteSpace(lcRemoteUrl) Then
                lcRemoteUrl = lcLines.First(Function(x) x.StartsWith(C_RemoteUrlKey)).Substring(C_RemoteUrlKey.Length)
            End If

            If lcLines.SkipWhile(Function(x) x <> C_FilesSection).Skip(1).Any(Function(x) x.Equals(pcFileName.Trim(), StringComparison.OrdinalIgnoreCase)) Then
                ' Read whole before writing, so a failed download leaves the old copy in place.
                Using loClient As New WebClient()
                    File.WriteAllBytes(GetAppPath() & pcFileName.Trim(), loClient.DownloadData(_RemoteUri(lcRemoteUrl, pcFileName)))
                End Using
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ThrowExceptionIfErrors()
    End Sub

    ''' <summary>
    ''' The application folder, ending with a directory separator.
    ''' </summary>
    Public Shared Function GetAppPath() As String
        Dim lcPath As String = AppDomain.CurrentDomain.BaseDirectory

        If Not lcPath.EndsWith(Path.DirectorySeparatorChar) Then
            lcPath &= Path.DirectorySeparatorChar
        End If
        Return lcPath
    End Function
#End Region

#Region "Private methods"
    Private Shared Function _IniPath(ByVal pcIniFileName As String) As String
        Return GetAppPath() & If(String.IsNullOrWhiteSpace(pcIniFileName), C_DefaultIniFileName, pcIniFileName.Trim())
    End Function

    ''' <summary>
    ''' The address of pcFileName under the remote location; a location without a scheme is a folder.
    ''' </summary>
    Private Shared Function _RemoteUri(ByVal pcRemoteUrl As String, ByVal pcFileName As String) As Uri
        Dim lcBase As String = pcRemoteUrl.Trim()

        If Not lcBase.Contains("://") Then
            lcBase = Path.GetFullPath(lcBase)
        End If
        If Not lcBase.EndsWith("/") AndAlso Not lcBase.EndsWith("\") Then
            lcBase &= "/"
        End If
        Return New Uri(New Uri(lcBase), pcFileName.Trim())
    End Function
#End Region

End Class
