Imports System.Runtime.Serialization

''' <summary>
''' The file part of an upload command; the file's bytes travel as the upload's chunks.
''' </summary>
<DataContract()>
Public Class R_File
End Class
