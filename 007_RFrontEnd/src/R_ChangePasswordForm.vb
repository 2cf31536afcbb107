' Lets a user set a new password and checks it against the account's security policy before it is
' stored. R_Init_From_Master records the user id, company id and policy kind. When the caller
' passes a R_SecurityPolicyDTO, the old-password label and box are hidden, so the old password is
' neither asked for nor sent. btnOK_Click collects every input and policy error into one
' R_Exception and shows them together. Only when no error arises does it send the hashed new
' password through R_SecurityPolicyClient.R_UpdatePassword and close with DialogResult OK. Under
' Option Compare Text, = and <> on strings ignore case.
Option Compare Text

Imports System.Runtime.InteropServices

Partial Public Class R_ChangePasswordForm
    Inherits R_FormBase

    Private _cUserId As String
    Private _cCompanyId As String
    ''' <summary>
    ''' Kept as Object and compared with "none" in btnOK_Click; that late-bound comparison follows
    ''' Option Compare Text, so "None" or "NONE" also skips the policy checks.
    ''' </summary>
    Private _cSecurityAndAccountPolicy As Object
    ''' <summary>
    ''' Loaded on each OK click when the policy kind is not "none"; if nothing was loaded it is
    ''' built from the ids alone, and in both cases it is what R_UpdatePassword receives.
    ''' </summary>
    Private _oSecurityPolicyDTO As R_Common.R_SecurityPolicyDTO

    Public Sub New()
        _oSecurityPolicyDTO = Nothing
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the ids and policy kind from whatever the opening form passes; a Nothing parameter
    ''' leaves all three fields unset.
    ''' </summary>
    Private Sub ChangePass_R_Init_From_Master(ByVal poParameter As Object) Handles MyBase.R_Init_From_Master
        If poParameter IsNot Nothing Then
            ' A ready policy DTO means no old password is needed, so its label and box are hidden,
            ' which also switches btnOK_Click to the reset path with an empty old hash.
            If TypeOf (poParameter) Is R_Common.R_SecurityPolicyDTO Then
                R_RadLabel1.Visible = False
                txtOld.Visible = False
                Dim loSecurityPolicyDTO As R_Common.R_SecurityPolicyDTO = DirectCast(poParameter, R_Common.R_SecurityPolicyDTO)
                _cUserId = loSecurityPolicyDTO.CUSER_ID
                _cCompanyId = loSecurityPolicyDTO.CCOMPANY_ID
                _cSecurityAndAccountPolicy = loSecurityPolicyDTO.cSecurityAndAccountPolicy
            Else
                ' Any other parameter is read late-bound through its UserId and CompId members,
                ' and the policy kind is fetched from the server instead.
                _cUserId = poParameter.UserId
                _cCompanyId = poParameter.CompId
                Dim loSecurityPolicyDTO As R_Common.R_SecurityPolicyParameterDTO = R_SecurityPolicyClient.R_GetSecurityPolicyParameter()
                _cSecurityAndAccountPolicy = loSecurityPolicyDTO.cSecurityAndAccountPolicy
            End If
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Every failed check adds to loEx rather than stopping, so the user sees all problems in
        ' one message at the end.
        Dim loEx As New R_Common.R_Exception
        Try
            If txtOld.Visible Then
                If String.IsNullOrEmpty(txtOld.Text) Then
                    loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC024", "", "", ""))
                End If
            End If
            If String.IsNullOrEmpty(txtNew.Text) Then
                loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC025", "", "", ""))
            End If
            If String.IsNullOrEmpty(txtRepeat.Text) Then
                loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC026", "", "", ""))
            End If
            ' String.Equals is ordinal and is not affected by Option Compare Text, so the two
            ' entries must also match in case.
            If Not txtNew.Text.Equals(txtRepeat.Text) Then
                loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC027", "", "", ""))
            End If
            ' The policy checks run only after the basic input checks pass.
            If Not loEx.Haserror Then
                If _cSecurityAndAccountPolicy <> "none" Then
                    ' Membuat DTO
                    Dim loSecurityPolicy As New R_Common.R_SecurityPolicyDTO With {
                        .CCOMPANY_ID = _cCompanyId.Trim(),
                        .CUSER_ID = _cUserId.Trim(),
                        .cSecurityAndAccountPolicy = _cSecurityAndAccountPolicy
                    }
                    ' GET Policy
                    _oSecurityPolicyDTO = R_SecurityPolicyClient.R_GetSecurityPolicy(loSecurityPolicy)
                    ' When the server returns no policy, all policy checks are skipped and the
                    ' fallback DTO below is used.
                    If _oSecurityPolicyDTO IsNot Nothing Then
                        ' The ids and policy kind are written back onto the returned DTO, since
                        ' its CCOMPANY_ID and CUSER_ID feed the history check and the DTO itself
                        ' goes to R_UpdatePassword.
                        _oSecurityPolicyDTO.CCOMPANY_ID = _cCompanyId.Trim()
                        _oSecurityPolicyDTO.CUSER_ID = _cUserId.Trim()
                        _oSecurityPolicyDTO.cSecurityAndAccountPolicy = _cSecurityAndAccountPolicy
                        With _oSecurityPolicyDTO
                            ' Length is counted after trimming: with a minimum of 8, "  abc1234  "
                            ' trims to 7 characters and adds EFC028, whose message text gets 8 in
                            ' its first placeholder.
                            If .LMINIMUM_PASSWORD_LENGTH Then
                                If .IMINIMUM_PASSWORD_LENGTH > txtNew.Text.Trim().Length Then
                                    loEx.Add("EFC028", String.Format(R_FrontEnd.R_ExternalException.R_GetClassError("EFC028", "", "", "").ErrDescp, .IMINIMUM_PASSWORD_LENGTH.ToString))
                                End If
                            End If

                            If .LMINIMUM_PASSWORD_AGE Then
                                If Not String.IsNullOrWhiteSpace(.cLastUpdatePassword) Then
                                    ' The last change date is parsed as yyyyMMdd, the current date
                                    ' is converted with CDate, and DateDiff counts whole days
                                    ' between them; with a minimum of 3 and a change 2 days ago, 3
                                    ' > 2 adds EFC029. A blank last-change date skips this check.
                                    If .IMINIMUM_PASSWORD_AGE > DateDiff(DateInterval.Day, Date.ParseExact(.cLastUpdatePassword, "yyyyMMdd", System.Globalization.CultureInfo.CurrentUICulture), CDate(.cCurrentDate)) Then
                                        loEx.Add("EFC029", String.Format(R_FrontEnd.R_ExternalException.R_GetClassError("EFC029", "", "", "").ErrDescp, .IMINIMUM_PASSWORD_AGE.ToString))
                                    End If
                                End If
                            End If

                            If .LENFORCE_PASSWORD_HISTORY Then
                                ' The history lookup gets the same hash that would be stored,
                                ' built from the trimmed new password with the lower-cased user
                                ' id; a True result means the password was used before.
                                If R_SecurityPolicyClient.R_CheckPasswordHistory(.CCOMPANY_ID, .CUSER_ID, R_Common.R_Utility.HashPassword(txtNew.Text.Trim(), _cUserId.ToLower()), .cSecurityAndAccountPolicy) Then
                                    loEx.Add("EFC030", String.Format(R_FrontEnd.R_ExternalException.R_GetClassError("EFC030", "", "", "").ErrDescp, .IENFORCE_PASSWORD_HISTORY.ToString))
                                End If
                            End If

                            If .LCOMPLEXITY Then
                                Dim llIsValid As Boolean = True
                                Dim llIsLetter As Boolean = False
                                Dim llIsUpper As Boolean = False
                                Dim llIsLower As Boolean = False
                                Dim llIsNumber As Boolean = False
                                Dim llIsSpecial As Boolean = False
                                Dim llIsContainUserID As Boolean = False

                                ' One pass sets a flag for each character class, and the checks
                                ' below read only the flags. Char.IsNumber accepts any Unicode
                                ' number, not only 0-9. Anything that is neither letter nor digit
                                ' counts as special, including a space inside the password.
                                For Each loChar As String In txtNew.Text.Trim()
                                    ' Check for an alphabetic character - upper or lowercase.
                                    If Char.IsLetter(loChar) = True Then
                                        llIsLetter = True
                                    End If
                                    ' Check for an uppercase character.
                                    If Char.IsUpper(loChar) = True Then
                                        llIsUpper = True
                                    End If
                                    ' Check for a lowercase character.
                                    If Char.IsLower(loChar) = True Then
                                        llIsLower = True
                                    End If
                                    ' Check for a numeric character.
                                    If Char.IsNumber(loChar) = True Then
                                        llIsNumber = True
                                    End If
                                    ' Check if the value is not a letter or number.
                                    If Char.IsLetterOrDigit(loChar) = False Then
                                        llIsSpecial = True
                                    End If
                                Next
                                ' CANNOT CONTAIN USER ID
                                llIsContainUserID = txtNew.Text.Trim().IndexOf(.CUSER_ID, StringComparison.OrdinalIgnoreCase) >= 0
                                If .LINCLUDE_LETTER Then
                                    If Not llIsLetter Then
                                        llIsValid = llIsValid And False
                                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC031", "", "", ""))
                                    End If
                                End If
                                If .LINCLUDE_UPPERCASE Then
                                    If Not llIsUpper Then
                                        llIsValid = llIsValid And False
                                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC032", "", "", ""))
                                    End If
                                End If
                                If .LINCLUDE_LOWERCASE Then
                                    If Not llIsLower Then
                                        llIsValid = llIsValid And False
                                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC033", "", "", ""))
                                    End If
                                End If
                                If .LINCLUDE_NUMBER Then
                                    If Not llIsNumber Then
                                        llIsValid = llIsValid And False
                                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC034", "", "", ""))
                                    End If
                                End If
                                If .LINCLUDE_SPECIAL_CHARACTER Then
                                    If Not llIsSpecial Then
                                        llIsValid = llIsValid And False
                                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC035", "", "", ""))
                                    End If
                                End If
                                ' The search ignores case, so the user id in a different case is
                                ' also caught.
                                If .LCANNOT_CONTAIN_USER_ID Then
                                    If llIsContainUserID Then
                                        llIsValid = llIsValid And False
                                        loEx.Add(R_FrontEnd.R_ExternalException.R_GetClassError("EFC036", "", "", ""))
                                    End If
                                End If
                            End If
                        End With
                    End If
                End If
                ' Reached when the policy kind is "none" or no policy came back; this DTO carries
                ' the ids untrimmed, unlike the one filled above.
                If _oSecurityPolicyDTO Is Nothing Then
                    _oSecurityPolicyDTO = New R_Common.R_SecurityPolicyDTO
                    _oSecurityPolicyDTO.cSecurityAndAccountPolicy = _cSecurityAndAccountPolicy
                    _oSecurityPolicyDTO.CCOMPANY_ID = _cCompanyId
                    _oSecurityPolicyDTO.CUSER_ID = _cUserId
                End If
                If Not loEx.Haserror Then
                    If txtOld.Visible Then
                        ' Both passwords are trimmed and hashed with the lower-cased user id, the
                        ' same way as for the history check.
                        R_SecurityPolicyClient.R_UpdatePassword(_oSecurityPolicyDTO, R_Common.R_Utility.HashPassword(txtNew.Text.Trim(), _cUserId.ToLower()), R_Common.R_Utility.HashPassword(txtOld.Text.Trim(), _cUserId.ToLower()))
                    Else
                        ' On the reset path the old-password box is hidden, so an empty string
                        ' goes in place of the old hash.
                        R_SecurityPolicyClient.R_UpdatePassword(_oSecurityPolicyDTO, R_Common.R_Utility.HashPassword(txtNew.Text.Trim(), _cUserId.ToLower()), "")
                    End If
                    Dim loculture As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture
                    ' The success text comes from the resource set under the thread's UI culture.
                    Dim lcMsg As String = R_Common.R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "ChangePassSuccess", loculture, "R_FrontEnd_msgrsc")
                    R_RadMessageBox.Show(lcMsg)
                    ' Setting DialogResult closes a modally shown form and reports success to its
                    ' caller.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If
        Catch ex As Exception
            ' Exceptions from server calls or date parsing join the same error list, so
            ' R_DisplayException shows them with any validation errors.
            loEx.Add(ex)
        End Try
        If loEx.Haserror Then
            R_DisplayException(loEx)
        End If

    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult OK, so the caller sees no password change.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
