' Groups enums that name the variants of save, batch save, delete, cancel and Ok/Print buttons.
' Their members have no explicit values, so they are numbered from zero in declaration order.
Imports System.Resources

Public Class R_eText 

#Region "List Of Enum"
    Public Enum R_TextSave
        Save
        SaveAndNext
        SaveAsDraft
        SaveAsDraftAndNext
    End Enum

    Public Enum R_TextSaveBatch
        Save
        SaveAsDraft
        SaveAll
    End Enum

    Public Enum R_TextDelete
        Delete
        DeleteAll
    End Enum

    Public Enum R_TextCancel
        Cancel
        Discard
        Abort
    End Enum

    Public Enum R_TextCrystalButton
        Ok
        Print
    End Enum
#End Region
End Class
