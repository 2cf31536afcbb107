' Extension methods for Telerik grid columns. setTextLanguageBased takes the column header from a
' resource assembly whose name is derived from the owning form's assembly. setMaxLengthUDTBase
' sets a text column's MaxLength from a field of R_UserDefineTypeEnumeration that the UDT name
' selects. Failures are shown in a message box rather than rethrown.
Imports Telerik.WinControls.UI

Module R_RadGridViewDataColumnExt

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub setTextLanguageBased(ByVal poControl As GridViewDataColumn, ByVal poControlLanguage As R_IResourceLanguage, Optional poParentControl As Telerik.WinControls.RadControl = Nothing)

        Try
            ' An empty resource id leaves the header untouched.
            If Not String.IsNullOrEmpty(poControlLanguage.R_ResourceId) Then
                If IsNothing(poControl) Then
                    Throw New Exception("Sender cannot null")
                End If

                Dim lcAssemblyForm As String
                ' Example: a form in assembly "Sales" gives "SalesResources", the marker type
                ' "SalesResources.Resources_Dummy_Class" and the resource
                ' "SalesResources.SalesResources_msgrsc"; the parent control is used when given,
                ' instead of walking from the column to its grid's form.
                If poParentControl Is Nothing Then
                    lcAssemblyForm = poControl.OwnerTemplate.MasterTemplate.Owner.FindForm.GetType().Assembly.GetName.Name.Trim & "Resources"
                Else
                    lcAssemblyForm = poParentControl.FindForm.GetType().Assembly.GetName.Name.Trim & "Resources"
                End If

                Dim loClass = Type.GetType(lcAssemblyForm & ".Resources_Dummy_Class, " & lcAssemblyForm)
                ' With no such resource assembly the header is silently left as is.
                If loClass Is Nothing Then
                    Exit Sub
                End If
                Dim lcResourceName As String = lcAssemblyForm & "_msgrsc"
                Dim loCurrentCulture As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
                Dim loRm As System.Resources.ResourceManager
                loRm = New System.Resources.ResourceManager(lcAssemblyForm & "." & lcResourceName, loClass.Assembly)
                loRm.IgnoreCase = True

                ' A key that is missing in that resource keeps the header.
                Dim lcText As String = loRm.GetString(poControlLanguage.R_ResourceId.ToString().Trim(), loCurrentCulture)
                If lcText IsNot Nothing Then poControl.HeaderText = lcText
            End If
        Catch ex As Resources.MissingManifestResourceException
        Catch ex As Exception
            ' A missing resource file is ignored above; any other failure, such as a null column,
            ' is only reported here.
            MsgBox("R_RadGridViewDataColumnExt - SetTextLanguageBase - " + ex.Message)
        End Try

    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Public Sub setMaxLengthUDTBase(ByVal poControl As Telerik.WinControls.UI.GridViewDataColumn, ByVal poUDT As R_IUserDefineType)
        Try
            If Not String.IsNullOrEmpty(poUDT.R_UDT.ToString().Trim()) Then
                ' Reads the static field named by the trimmed R_UDT as the length; a column that
                ' is not an R_GridViewTextBoxColumn, or a name with no matching field, ends in the
                ' message box.
                DirectCast(poControl, R_GridViewTextBoxColumn).MaxLength = CInt(GetType(R_UserDefineTypeEnumeration).GetField(poUDT.R_UDT.ToString().Trim()).GetValue(Nothing))
            End If
        Catch ex As Exception
            MsgBox("SetMaxLengthUDTBase - " + ex.Message)
        End Try
    End Sub

End Module
