''' <summary>
''' What the process-and-upload service does with an upload: a batch of an object, a file to
''' process, or a file / object handed over in one blocking call.
''' </summary>
Public Enum eUploadType
    BatchProcess
    ProcessFile
    Manual
End Enum
