' Extension methods for Telerik RadItem controls. One sets the caption from a localized resource
' file, and the other sets a font from a font-type setting. Failures are shown in a message box
' instead of being thrown, so callers carry on.
Imports Telerik.WinControls
Imports R_Common
Imports System.Drawing
Friend Module R_RadItemExt

    <System.Runtime.CompilerServices.Extension()>
    Public Sub setTextLanguageBased(ByVal poControl As RadItem, ByVal poControlLanguage As Object)
        Try
            Dim loType As Type
            Dim lcKey As String
            Dim loRm As Resources.ResourceManager
            Dim lcCulture As String, lcNameSpace As String
            Dim lcCultureInfo As Globalization.CultureInfo
            Dim lcControlName As String

            If poControl Is Nothing Then
                Throw New Exception("Sender cannot null")
            End If

            ' Late-bound: any object exposing R_ResourceId works here. An empty id leaves the text
            ' unchanged.
            lcControlName = poControlLanguage.R_ResourceId
            If Not String.IsNullOrEmpty(lcControlName) Then
                Dim lcCaption As String = poControlLanguage.R_ResourceId

                If Not String.IsNullOrEmpty(lcCaption) Then
                    ' The resource namespace is the parent form's namespace with "Resources"
                    ' appended. For example, a form in Sales gives SalesResources.
                    lcNameSpace = DirectCast(poControl, R_IRadItem).R_FormParent.GetType().Namespace.Trim & "Resources"
                    ' That namespace also serves as the assembly name. If this type cannot be
                    ' resolved, the text is left unchanged and no message is shown.
                    loType = Type.GetType(lcNameSpace & ".Resources_Dummy_Class, " & lcNameSpace)

                    If loType Is Nothing Then
                        Exit Sub
                    End If

                    lcCulture = lcNameSpace & "_msgrsc"
                    ' Get the current thread's culture.            
                    lcCultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture


                    ' The base name repeats the namespace, for example
                    ' SalesResources.SalesResources_msgrsc, and is read from the marker type's
                    ' assembly.
                    loRm = New Resources.ResourceManager(lcNameSpace & "." & lcCulture, loType.Assembly)
                    loRm.IgnoreCase = True
                    Dim lcText As String = loRm.GetString(lcCaption.Trim, lcCultureInfo)
                    ' A missing key returns Nothing, so the text stays unchanged. A missing
                    ' resource file raises MissingManifestResourceException, which is ignored
                    ' without a message.
                    If lcText IsNot Nothing Then poControl.Text = lcText
                End If
            End If
        Catch ex As Resources.MissingManifestResourceException
        Catch ex As Exception
            MsgBox("R_RadControlExt - setTextLanguageBased - " & ex.Message)
        End Try
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub setFont(ByVal poControl As RadItem, ByVal poFont As R_IFontType)
        ' Any font type not matched below keeps Calibri 9 regular.
        Dim lcFont As String = "Calibri"
        Dim liFontSize As Integer = 9
        Dim loFont As Font
        Dim loFontStyle As FontStyle = FontStyle.Regular

        Try

            Select Case poFont.R_FontType
                Case R_FontTypeEnumeration.eFontType.Reguler
                    lcFont = "Calibri"
                    liFontSize = 9
                Case R_FontTypeEnumeration.eFontType.Caption
                    lcFont = "Calibri"
                    liFontSize = 12
                Case R_FontTypeEnumeration.eFontType.GroupBox
                    lcFont = "Calibri"
                    liFontSize = 12
                Case R_FontTypeEnumeration.eFontType.Header
                    lcFont = "Calibri"
                    liFontSize = 18
                Case R_FontTypeEnumeration.eFontType.Notes
                    lcFont = "Calibri"
                    liFontSize = 9
                    loFontStyle = FontStyle.Italic
            End Select

            ' For example, Header gives Calibri 18 regular and Notes gives Calibri 9 italic.
            loFont = New Font(lcFont, liFontSize, loFontStyle)

            poControl.Font = loFont

        Catch ex As Exception
            MsgBox("R_RadControlExt - setFont - " & ex.Message)
        End Try
    End Sub

End Module
