' Defines named length limits, plus a property-grid converter that offers their names as the only
' allowed choices. setMaxLengthUDTBase finds a chosen name by reflection on
' R_UserDefineTypeEnumeration and uses its value as a text box MaxLength. Because the converter
' builds its list from those same fields, adding a constant also adds a choice.
Imports System.ComponentModel
Imports System.Reflection
Imports System.ComponentModel.Design

Public Class R_UserDefineTypeEnumeration
#Region "User Defined Type"
    ''' <summary>
    ''' Each value becomes R_RadTextBox.MaxLength when its name is chosen.
    ''' </summary>
    Public Const RecordNo1 As Integer = 5
    Public Const RecordNo2 As Integer = 3
    Public Const RecordNo3 As Integer = 2
    Public Const RecordNo4 As Integer = 5
    Public Const [Id] As Integer = 10
    Public Const [Name] As Integer = 40
#End Region

End Class

Public Class R_UserDefineTypeConverter
    Inherits StringConverter

    ''' <summary>
    ''' Shared by every converter instance and filled on the first call that succeeds.
    ''' </summary>
    Private Shared loSvc As StandardValuesCollection

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        'If the values are already collected,
        'just return the existing ones and don't bother getting the values all over again.

        If (loSvc Is Nothing) Then
            Try
                Dim Svc As List(Of String) = New List(Of String)

                ' Every public field of the class is listed by name, and these values are the only
                ' ones allowed.
                For Each loItem As System.Reflection.FieldInfo In GetType(R_UserDefineTypeEnumeration).GetFields
                    Svc.Add(loItem.Name.ToString)
                Next

                loSvc = New StandardValuesCollection(Svc)

            Catch ex As Exception
                ' On failure loSvc stays Nothing, so Nothing is returned and the next call tries
                ' again.
                MsgBox("R_UserDefineTypeConverter - GetStandardValues - " & ex.Message)
            End Try
        End If

        Return loSvc
    End Function

End Class
