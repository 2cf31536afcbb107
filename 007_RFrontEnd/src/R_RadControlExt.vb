' Helpers that set the text, maximum length and font of Telerik RadControls from resource files
' and from the R_UserDefineTypeEnumeration and R_FontTypeEnumeration definitions. Text lookups use
' the current thread's UI culture. Every helper catches its own errors and shows them in a message
' box instead of rethrowing, so a failure leaves the control partly set and the caller is not
' told. Missing resource files are ignored silently.
Imports System.Windows.Forms

Friend Module R_RadControlExt

    ''' <summary>
    ''' mengubah text sesuai dengan culture dan resourceManager
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub setTextLanguageBased(poControl As Telerik.WinControls.RadControl, poControlLanguage As Object)
        Try
            If poControl Is Nothing Then
                Throw New Exception("Sender cannot null")
            End If

            ' poControlLanguage is typed Object, so R_ResourceId is found by late binding; an
            ' object without that member throws, and the error is shown in the message box.
            If Not String.IsNullOrEmpty(poControlLanguage.R_ResourceId) Then

                Dim loTypeRsx As Type
                Dim loRsxMng As Resources.ResourceManager
                Dim lcRsxBaseName As String
                Dim lcRsxName As String
                Dim loCultureInfo As Globalization.CultureInfo
                Dim lcRsxId As String = poControlLanguage.R_ResourceId

                If Not String.IsNullOrEmpty(lcRsxId) Then
                    ' The resource assembly name is the form's namespace plus "Resources": for a
                    ' form in namespace Abc, this loads type "AbcResources.Resources_Dummy_Class,
                    ' AbcResources" and base name "AbcResources.AbcResources_msgrsc". A control
                    ' not yet placed on a form has no FindForm result and ends in the message box.
                    lcRsxName = poControl.FindForm().GetType().Namespace.Trim() + "Resources"

                    loTypeRsx = Type.GetType(lcRsxName + ".Resources_Dummy_Class, " + lcRsxName)
                    ' If no such resources assembly can be loaded, the text is left as it is
                    ' without any message.
                    If loTypeRsx Is Nothing Then
                        Exit Sub
                    End If

                    lcRsxBaseName = lcRsxName + "_msgrsc"
                    loCultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
                    loRsxMng = New Resources.ResourceManager(lcRsxName + "." + lcRsxBaseName, loTypeRsx.Assembly)
                    loRsxMng.IgnoreCase = True
                    ' A key missing from the resources returns Nothing and keeps the text. A
                    ' missing resource file is swallowed silently by the first Catch.
                    Dim lcText As String = loRsxMng.GetString(lcRsxId.Trim(), loCultureInfo)
                    If lcText IsNot Nothing Then poControl.Text = lcText
                End If
            End If

        Catch ex As Resources.MissingManifestResourceException

        Catch ex As Exception
            MsgBox("R_RadControlExt - setTextLanguageBased - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Menu text comes from the shared LanreNixResources assembly with base "R_FrontEnd_msgrsc". An
    ''' empty or missing entry keeps the current text.
    ''' </summary>
    Public Sub setTextLanguageBasedMenu(poControl As Telerik.WinControls.RadControl, poControlLanguage As R_IResourceLanguageMenu)
        Try
            Dim loCultureInfo As Globalization.CultureInfo
            Dim lcText As String

            loCultureInfo = Threading.Thread.CurrentThread.CurrentUICulture

            ' Whatever R_ResourceIdMenu holds is turned into a string with ToString and trimmed,
            ' and is then used as the key.
            lcText = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), poControlLanguage.R_ResourceIdMenu.ToString.Trim(), loCultureInfo, "R_FrontEnd_msgrsc")

            If Not String.IsNullOrEmpty(lcText) Then
                poControl.Text = lcText
            End If

        Catch ex As Resources.MissingManifestResourceException

        Catch ex As Exception
            MsgBox("R_RadControlExt - setTextLanguageBasedMenu - " & ex.Message)
        End Try
    End Sub

    Public Sub setMaxLengthUDTBase(poControl As Telerik.WinControls.RadControl, poUDT As R_IUserDefineType)
        Try
            ' An empty UDT name leaves MaxLength unchanged. A name with no matching field makes
            ' GetField return Nothing, and a control that is not an R_RadTextBox fails the cast;
            ' both end in the message box.
            If Not String.IsNullOrEmpty(poUDT.R_UDT.ToString.Trim()) Then
                ' The value comes from the constant's field by its name: a UDT of "Name" sets
                ' MaxLength to 40.
                DirectCast(poControl, R_RadTextBox).MaxLength = CInt(GetType(R_UserDefineTypeEnumeration).GetField(poUDT.R_UDT.ToString.Trim()).GetValue(Nothing))
            End If
        Catch ex As Exception
            MsgBox("R_RadControlExt - setMaxLengthUDTBase - " & ex.Message)
        End Try
    End Sub

    Public Sub setFont(poControl As Telerik.WinControls.RadControl, poFont As R_IFontType)
        ' These defaults, Calibri 9 regular, also cover any font type the Select Case does not
        ' list.
        Dim lcFontFamily As String = "Calibri"
        Dim liFontSize As Integer = 9
        Dim loFont As System.Drawing.Font
        Dim leFontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        Try
            Select Case poFont.R_FontType
                Case R_FontTypeEnumeration.eFontType.Caption
                    lcFontFamily = "Calibri"
                    liFontSize = 12
                Case R_FontTypeEnumeration.eFontType.GroupBox
                    lcFontFamily = "Calibri"
                    liFontSize = 12
                Case R_FontTypeEnumeration.eFontType.Header
                    lcFontFamily = "Calibri"
                    liFontSize = 18
                Case R_FontTypeEnumeration.eFontType.Notes
                    lcFontFamily = "Calibri"
                    liFontSize = 9
                    leFontStyle = System.Drawing.FontStyle.Italic
                Case R_FontTypeEnumeration.eFontType.Reguler
                    lcFontFamily = "Calibri"
                    liFontSize = 9
            End Select

            ' Buttons and group boxes are always bold, so Notes loses its italic style on them. A
            ' Header button gets Calibri 18 bold.
            If TypeOf poControl Is R_RadButton Then
                loFont = New System.Drawing.Font(lcFontFamily, liFontSize, System.Drawing.FontStyle.Bold)
                poControl.Font = loFont
            ElseIf TypeOf poControl Is R_RadGroupBox Then
                loFont = New System.Drawing.Font(lcFontFamily, liFontSize, System.Drawing.FontStyle.Bold)
                ' For a group box only the header font changes; its contents keep their own font.
                DirectCast(poControl, R_RadGroupBox).GroupBoxElement.Header.Font = loFont
            ElseIf TypeOf poControl Is R_RadDropDownButton Then
                ' Drop-down buttons always use the regular style, applied to the button element
                ' and not to the control.
                loFont = New System.Drawing.Font(lcFontFamily, liFontSize)
                DirectCast(poControl, R_RadDropDownButton).DropDownButtonElement.Font = loFont
            Else
                loFont = New System.Drawing.Font(lcFontFamily, liFontSize, leFontStyle)
                poControl.Font = loFont
            End If

        Catch ex As Exception
            MsgBox("R_RadControlExt - setFont - " & ex.Message)
        End Try
    End Sub
End Module
