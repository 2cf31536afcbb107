' Gives a string property a fixed list of choices in designers and property grids. The choices are
' the field names of R_ResourceLanguangeEnumeration, built once and shared, and any other text is
' rejected because the list is exclusive.
Imports System.ComponentModel

Class R_ResourceLanguangeTypeConverter
    Inherits StringConverter
    Private Shared loSvc As System.ComponentModel.TypeConverter.StandardValuesCollection

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        If (loSvc Is Nothing) Then
            Dim loResultList As New List(Of String)()

            Try
                For Each loField As System.Reflection.FieldInfo In GetType(R_ResourceLanguangeEnumeration).GetFields()
                    loResultList.Add(loField.Name.ToString())
                Next
                loSvc = New System.ComponentModel.TypeConverter.StandardValuesCollection(loResultList)
            Catch ex As Exception
                MsgBox("R_ResourceLanguangeTypeConverter - GetStandardValues - " & ex.Message)
            End Try

        End If
        Return loSvc
    End Function
End Class
