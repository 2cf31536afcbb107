Imports R_Common

''' <summary>
''' Double-clicking the button in the designer creates a handler for R_Before_Open_Form.
''' </summary>
<System.ComponentModel.DefaultEvent("R_Before_Open_Form")>
Public Class R_EmailTemplateButton
    Inherits R_RadButton

#Region "Properties Handling Cancellation"

    Private _lWithLock As Boolean = False

#End Region

#Region "Properties"
    ''' <summary>
    ''' Set this to True if you want to use locking before opening PopUp Form
    ''' </summary>
    ''' 
    <System.ComponentModel.Bindable(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Sollania FrontEnd Library")>
    <System.ComponentModel.Description("Set this to True if you want to use locking before opening PopUp Form")>
    <System.ComponentModel.DefaultValue(False)>
    Public Property R_WithLock() As Boolean
        Get
            Return _lWithLock
        End Get
        Set(ByVal value As Boolean)
            _lWithLock = value
        End Set
    End Property

    Private _cTitle As String

#Region "Title Form"
    ''' <summary>
    ''' Set title form
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Sollania FrontEnd Library")>
    <System.ComponentModel.Description("Set title form")>
    Public Property R_Title() As String
        Get
            Return _cTitle
        End Get
        Set(ByVal value As String)
            _cTitle = value
        End Set
    End Property
#End Region

    Private _IsShowDialog As Boolean = True

#Region "IsShowDialog Form"
    ''' <summary>
    ''' Set show dialog form
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Sollania FrontEnd Library")>
    <System.ComponentModel.Description("Set show dialog form")>
    <System.ComponentModel.DefaultValue(True)>
    Public Property R_IsShowDialog() As Boolean
        Get
            Return _IsShowDialog
        End Get
        Set(ByVal value As Boolean)
            _IsShowDialog = value
        End Set
    End Property
#End Region

#End Region

#Region "Events"

#Region "R_Before_Open_Form"
    ''' <summary>
    ''' Event Before Open Popup
    ''' </summary>
    ''' <param name="poParameter">R_EmailTemplateFormPar containing data for the popup form</param>
    ''' <remarks></remarks>
    Public Event R_Before_Open_Form As R_Before_Open_FormEventHandler

    ''' <summary>
    ''' The parameter is passed ByRef and starts as Nothing. A handler must assign it, or no popup
    ''' is opened.
    ''' </summary>
    Public Delegate Sub R_Before_Open_FormEventHandler(ByRef poParameter As R_EmailTemplateFormPar)
#End Region


#Region "R_After_Open_Form"
    ''' <summary>
    ''' Event After open Form
    ''' </summary>
    ''' <param name="poPopUpResult">Set result from form popup</param>
    ''' <param name="poPopUpEntityResult">Entity result</param>
    ''' <remarks></remarks>
    Public Event R_After_Open_Form As R_After_Open_FormEventHandler

    Public Delegate Sub R_After_Open_FormEventHandler(ByVal poPopUpResult As DialogResult, ByVal poPopUpEntityResult As Object)

    Friend Sub _After_Open_Form(ByVal poPopupResult As DialogResult, ByVal poPopupEntityResult As Object)
        RaiseEvent R_After_Open_Form(poPopupResult, poPopupEntityResult)
    End Sub
#End Region

#End Region

    Private Sub R_EmailTemplateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        R_EmailTemplateButton_Click()
    End Sub

    Private Sub R_EmailTemplateButton_Click()
        Dim loLoc As Point
        Dim loFormPopUp As R_FormBase = Nothing 'If form is set as popup then it must be inherited by R_FormBase
        Dim loParam As R_EmailTemplateFormPar = Nothing
        ' This full access applies only when locking is off. With locking on, the host form's
        ' access is used instead.
        Dim lcAccessDetail As String = "A,U,D,P,V" 'Full access. See R_eFrontSetAccess for details
        Dim loEx As New R_Exception
        Dim llLocked As Boolean = False

        Try
            'Is locking necessary?
            If _lWithLock = True Then
                ' The lock is taken before R_Before_Open_Form is raised.
                DirectCast(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Lock)
                llLocked = True
                lcAccessDetail = DirectCast(Me.FindForm(), R_IFormAccess).R_AccessDetail
            End If

            'Raise Before Open Event
            RaiseEvent R_Before_Open_Form(loParam)

            'Validate loParam, if not set as input parameter for popup then dont proceed
            If loParam Is Nothing Then
                Exit Sub
            End If

            'Lookup Object is necessary for creating a new popup form
            loFormPopUp = New R_EmailTemplateForm
            If loFormPopUp IsNot Nothing Then
                ' An inquiry host always gives the popup view-only access, whether or not locking
                ' is on.
                If DirectCast(Me.FindForm(), R_FormBase).R_IsInquiryForm Then
                    lcAccessDetail = "V"
                End If
                DirectCast(loFormPopUp, R_IFormAccess)._SetAccess(lcAccessDetail)
                Dim llValidate As Boolean
                llValidate = True

                ' Validation can set llValidate to False ByRef. In that case nothing is shown.
                loFormPopUp._ValidationOpenPopupForm(loParam, llValidate)

                If llValidate Then
                    'Reset PopUpEntityResult & PopUpResult
                    DirectCast(Me.FindForm(), R_FormBase).R_SetPopUpEntityResult(Nothing)
                    DirectCast(Me.FindForm(), R_FormBase).R_SetPopUpResult(Windows.Forms.DialogResult.Abort)

                    'Initialize default parameter
                    DirectCast(loFormPopUp, R_IFormBase)._InitFromMaster(loParam, R_eFormModel.Email, Me, Nothing)

                    'Initialize Title
                    If Not String.IsNullOrEmpty(_cTitle) Then
                        loFormPopUp.Text = _cTitle
                    End If

                    'Set popup owner is necessary
                    loFormPopUp._SetPopupOwner(DirectCast(Me.FindForm(), R_FormBase))    'So it is garanteed that a popup must be inherited by R_FormBase

                    'Is ShowDialog
                    If _IsShowDialog Then
                        DirectCast(loFormPopUp, Form).Owner = Me.FindForm()
                        If Me.FindForm() IsNot Nothing Then
                            ' The host position is saved here and restored after the dialog
                            ' closes.
                            loLoc = DirectCast(DirectCast(Me.FindForm(), Form), R_FormBase).Location
                        End If
                        DirectCast(loFormPopUp, Form).ShowDialog()
                        DirectCast(DirectCast(Me.FindForm(), Form), R_FormBase).Location = loLoc
                        'Is locking necessary?
                        If _lWithLock = True Then
                            llLocked = False
                            DirectCast(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
                        End If

                        'Check whether there is any value
                        Dim loForm As R_FormBase = DirectCast(Me.FindForm(), R_FormBase)
                        ' An Abort result means the popup never set an answer, so no event is
                        ' raised.
                        If loForm.R_PopUpResult = DialogResult.OK OrElse loForm.R_PopUpResult = DialogResult.Cancel Then
                            _After_Open_Form(loForm.R_PopUpResult, loForm.R_PopUpEntityResult)
                        End If
                    Else
                        ' Show Non Modul
                        Me.FindForm().Enabled = False
                        If llLocked Then
                            AddHandler DirectCast(loFormPopUp, Form).FormClosed, Sub(s, ev) DirectCast(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
                        End If
                        DirectCast(loFormPopUp, Form).Show()
                        llLocked = False
                    End If
                Else
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            ' Exceptions are gathered here and then shown through the host form.
            loEx.Add(ex)
        Finally
            ' A lock still held here has no form to release it: none opened, or opening failed.
            If llLocked Then
                DirectCast(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
            End If
        End Try

        If loEx.Haserror Then
            DirectCast(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

End Class
