''' <summary>
''' Mail merge output options Generate, View and Print, numbered 0 to 2.
''' </summary>
Public Enum R_eMailMergeOutputOption
    Generate
    View
    Print
End Enum
