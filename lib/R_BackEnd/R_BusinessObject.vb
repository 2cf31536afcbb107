Imports R_Common

''' <summary>
''' Base of a business object on the application server. A subclass supplies R_Display,
''' R_Saving and R_Deleting; the service runs them through R_GetRecord, R_Save and R_Delete.
''' </summary>
Public MustInherit Class R_BusinessObject(Of T)

    Protected MustOverride Function R_Display(ByVal poEntity As T) As T
    Protected MustOverride Sub R_Saving(ByVal poNewEntity As T, ByVal poCRUDMode As eCRUDMode)
    Protected MustOverride Sub R_Deleting(ByVal poEntity As T)

    ''' <summary>
    ''' The stored record with the key of poEntity (Nothing when there is none).
    ''' </summary>
    Public Function R_GetRecord(ByVal poEntity As T) As T
        Return R_Display(poEntity)
    End Function

    ''' <summary>
    ''' Adds or edits the entity, then returns the record as stored.
    ''' </summary>
    Public Function R_Save(ByVal poNewEntity As T, ByVal poCRUDMode As eCRUDMode) As T
        R_Saving(poNewEntity, poCRUDMode)
        Return R_Display(poNewEntity)
    End Function

    Public Sub R_Delete(ByVal poEntity As T)
        R_Deleting(poEntity)
    End Sub

End Class
