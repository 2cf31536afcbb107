' Translates pivot grid UI strings into resource messages. At construction, the public constants
' of PivotStringId are read into name/value pairs. Each lookup maps the requested id back to its
' constant's name and loads the message "Pivot" plus that name for the current UI culture, falling
' back to a PivotNotFound message.
Option Compare Text

Imports Telerik.WinControls.UI

Friend Class R_RadPivotLocalization
    Inherits PivotGridLocalizationProvider

    Private goListPivotList As New List(Of R_PivotStringCollection)
    Public Sub New()
        goListPivotList = GetStringsFromClassConstants(GetType(PivotStringId))
    End Sub

    Public Overrides Function GetLocalizedString(id As String) As String
        Dim loCulture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
        Dim lcCodePivot As String = Nothing
        Dim lcPivotString As String = id

        If goListPivotList IsNot Nothing Then
            ' The id is matched against constant values, not names. Under Option Compare Text the
            ' match ignores case, and the first match wins.
            Dim loPivot As R_PivotStringCollection = (From loListPivot In goListPivotList
                           Where loListPivot.Description = lcPivotString).FirstOrDefault()
            If loPivot IsNot Nothing Then
                lcCodePivot = loPivot.Code
            End If

            If Not String.IsNullOrWhiteSpace(lcCodePivot) Then
                ' For example, an id equal to the value of a constant named Foo loads the key
                ' "PivotFoo" from the R_FrontEnd_msgrsc resources.
                Return R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Pivot" & lcCodePivot, loCulture, "R_FrontEnd_msgrsc")
            End If
        End If

        ' Reached when the list is Nothing, when no constant value matches, or when the matched
        ' name is blank.
        Return R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "PivotNotFound", loCulture, "R_FrontEnd_msgrsc")
    End Function

    Friend Function GetStringsFromClassConstants(ByVal type As Type) As List(Of R_PivotStringCollection)
        Dim loListAll As New ArrayList
        Dim loListFieldInfo As System.Reflection.FieldInfo() = type.GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.FlattenHierarchy)

        For Each fieldInfoObject As System.Reflection.FieldInfo In loListFieldInfo
            ' IsLiteral without IsInitOnly keeps only Const fields, so ReadOnly statics are
            ' skipped. FlattenHierarchy also picks up public constants inherited from base types.
            If fieldInfoObject.IsLiteral AndAlso Not fieldInfoObject.IsInitOnly Then

                loListAll.Add(fieldInfoObject)

            End If
        Next fieldInfoObject

        Dim loListResult As New List(Of R_PivotStringCollection)
        Dim loListFieldInfoTemp As System.Reflection.FieldInfo()

        ' Code is the constant's name and Description its value. The value is read with
        ' GetValue(Nothing) because constants need no instance.
        loListFieldInfoTemp = DirectCast(loListAll.ToArray(GetType(Reflection.FieldInfo)), System.Reflection.FieldInfo())
        For Each loFieldInfoTemp As System.Reflection.FieldInfo In loListFieldInfoTemp
            loListResult.Add(
            New R_PivotStringCollection With {
            .Code = loFieldInfoTemp.Name,
            .Description = CType(loFieldInfoTemp.GetValue(Nothing), String)
        }
        )
        Next loFieldInfoTemp

        Return loListResult
    End Function
End Class

''' <summary>
''' Holds one name/value pair of a string constant for the lookup in GetLocalizedString.
''' </summary>
Friend Class R_PivotStringCollection
    Public Property Code As String
    Public Property Description As String
End Class
