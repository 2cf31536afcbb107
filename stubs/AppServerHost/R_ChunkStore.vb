' Stand-in for the company's application server: where uploaded chunks wait until their command comes, as files
' Upload/<company>_<user>_<guid>/<seq> under the host's folder.
Imports System.IO

''' <summary>
''' The chunks of the uploads (e-mail files, process uploads), kept as files and put back together in
''' SEQ_NO order.
''' </summary>
Public Module R_ChunkStore

    Private Function _Folder(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcKeyGuid As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Upload", pcCompanyId & "_" & pcUserId & "_" & pcKeyGuid)
    End Function

    Public Sub R_SaveChunk(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcKeyGuid As String, ByVal piSeqNo As Integer, ByVal pbData As Byte())
        Dim lcFolder As String = _Folder(pcCompanyId, pcUserId, pcKeyGuid)
        Directory.CreateDirectory(lcFolder)
        File.WriteAllBytes(Path.Combine(lcFolder, piSeqNo.ToString()), pbData)
    End Sub

    ''' <summary>The uploaded bytes of the key, whose chunks are then removed; Nothing when none came.</summary>
    Public Function R_TakeChunks(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcKeyGuid As String) As Byte()
        Dim lcFolder As String = _Folder(pcCompanyId, pcUserId, pcKeyGuid)
        If Not Directory.Exists(lcFolder) Then
            Return Nothing
        End If
        Dim lbData As Byte() = Directory.GetFiles(lcFolder).OrderBy(Function(x) CInt(Path.GetFileName(x))).SelectMany(Function(x) File.ReadAllBytes(x)).ToArray()
        Directory.Delete(lcFolder, True)
        Return lbData
    End Function

    Public Sub R_DeleteChunks(ByVal pcCompanyId As String, ByVal pcUserId As String, ByVal pcKeyGuid As String)
        Dim lcFolder As String = _Folder(pcCompanyId, pcUserId, pcKeyGuid)
        If Directory.Exists(lcFolder) Then
            Directory.Delete(lcFolder, True)
        End If
    End Sub

End Module
