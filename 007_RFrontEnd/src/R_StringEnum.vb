' Reads the text attached to an enum member by the R_StringValue attribute, returning an empty
' string when the member carries none.
Imports System.Reflection

Public Class R_StringEnum
    ''' <summary>
    ''' Private, so the class is used only through its shared function.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Shared Function GetStringValue(peValue As [Enum]) As String
        Dim lcResult As String = ""
        Dim oType As Type = peValue.GetType()
        ' The member is found by the name ToString gives for the value.
        Dim oFieldInfo As FieldInfo = oType.GetField(peValue.ToString())
        Dim StrAttr As R_StringValue() = TryCast(oFieldInfo.GetCustomAttributes(GetType(R_StringValue), False), R_StringValue())
        If StrAttr.Length > 0 Then
            lcResult = StrAttr(0).Value
        End If
        Return lcResult
    End Function
End Class

''' <summary>
''' Carries one fixed text for an enum member, read back by GetStringValue.
''' </summary>
Friend Class R_StringValue
    Inherits Attribute
    Private ReadOnly _Value As String
    Public Sub New(value As String)
        _Value = value
    End Sub
    Public ReadOnly Property Value() As String
        Get
            Return _Value
        End Get
    End Property
End Class
