Namespace Global.R_StorageCommon

    ''' <summary>
    ''' Where a file is kept: in the storage database (LocalStorage) or with a cloud provider.
    ''' </summary>
    Public Enum R_EStorageType
        CloudStorage
        LocalStorage
    End Enum

    Public Enum R_EProviderForCloudStorage
        Azure
        Google
    End Enum

    ''' <summary>
    ''' The record a stored file belongs to: company, data type (e.g. a table name) and up to ten key values.
    ''' </summary>
    Public Class R_BusinessKeyParameter
        Public Property CCOMPANY_ID As String
        Public Property CDATA_TYPE As String
        Public Property CKEY01 As String
        Public Property CKEY02 As String
        Public Property CKEY03 As String
        Public Property CKEY04 As String
        Public Property CKEY05 As String
        Public Property CKEY06 As String
        Public Property CKEY07 As String
        Public Property CKEY08 As String
        Public Property CKEY09 As String
        Public Property CKEY10 As String
    End Class

    ''' <summary>
    ''' A file to store (R_StorageUtility.AddFile): its bytes, name and extension, the user who stores it, where
    ''' it goes and the business keys of its record.
    ''' </summary>
    Public Class R_AddParameter
        Public Property UserId As String
        Public Property StorageType As R_EStorageType
        Public Property ProviderCloudStorage As R_EProviderForCloudStorage
        Public Property UploadData As Byte()
        Public Property FileName As String
        Public Property FileExtension As String
        Public Property BusinessKeyParameter As New R_BusinessKeyParameter
    End Class

    ''' <summary>
    ''' The id under which a file was stored.
    ''' </summary>
    Public Class R_SaveResult
        Public Property StorageId As String
    End Class

End Namespace
