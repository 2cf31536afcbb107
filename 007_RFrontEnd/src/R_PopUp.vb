' Provides a button that opens a pop-up form for detail work, optionally while holding a lock on
' the owning form's sub-detail, and reports the pop-up's outcome. A click raises
' R_Before_Open_Form for a handler to supply the form and a parameter, then R_Access_PopUp_Form to
' adjust the access string, before the pop-up is validated, initialised and shown. The owning
' R_FormBase carries the shared state: its pop-up result is reset to Abort before the show and
' read back afterwards to decide whether R_After_Open_Form fires. A modal pop-up is disposed on
' return; a modeless one is left open with the owner disabled.
Imports System.ComponentModel
Imports R_Common

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Public Partial Class R_PopUp
    Inherits R_RadButton
#Region "variable"
    ''' <summary>
    ''' When True, the click locks the owner's sub-detail and takes the access string from the
    ''' owner's R_AccessDetail instead of the default.
    ''' </summary>
    Private _lWithLock As Boolean = False
    Private _cTitle As String
    ''' <summary>
    ''' Chooses ShowDialog (True) or a modeless Show; this also decides whether the Finally block
    ''' disposes the pop-up.
    ''' </summary>
    Private _IsShowDialog As Boolean = True

    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Public Event R_Access_PopUp_Form(ByRef pcPopUpAccess As String)
    Public Event R_After_Open_Form(ByVal poPopUpResult As System.Windows.Forms.DialogResult, ByVal poPopUpEntityResult As Object)
#End Region

#Region "property"
    <Browsable(True), _
    Bindable(False), _
    Category("Sollania FrontEnd Library"), _
    DefaultValue(False), _
    Description("Set this to True if you want to use locking before opening PopUp Form")> _
    Public Property R_WithLock() As Boolean
        Get
            Return _lWithLock
        End Get
        Set(Value As Boolean)
            _lWithLock = Value
        End Set
    End Property
    <Browsable(True), _
    Category("Sollania FrontEnd Library"), _
    Description("Set title form")> _
   Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(Value As String)
            _cTitle = Value
        End Set
    End Property
    <Browsable(True), _
    Category("Sollania FrontEnd Library"), _
    Description("Set show dialog form"), DefaultValue(True)> _
    Public Property R_IsShowDialog As Boolean
        Get
            Return _IsShowDialog
        End Get
        Set(Value As Boolean)
            _IsShowDialog = Value
        End Set
    End Property
#End Region

#Region "Event handler"
    Private Sub R_PopUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        R_PopUp_Click()
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' lLocked records whether this call still holds the lock, so the Finally block unlocks exactly
    ''' once after any early exit or exception.
    ''' </summary>
    Private Sub R_PopUp_Click()
        Dim loFormLocation As Point

        Dim loTargetForm As R_FormBase = Nothing
        Dim loParameter As Object = Nothing
        ' Default access when no lock is taken; R_Access_PopUp_Form handlers may replace it ByRef
        ' either way.
        Dim lcAccess As String = "A,U,D,P,V"
        Dim loEx As New R_Exception
        Dim lLocked As Boolean = False
        Try
            If _lWithLock Then
                CType(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Lock)
                lLocked = True
                lcAccess = CType(Me.FindForm(), R_IFormAccess).R_AccessDetail
            End If

            'raise before
            RaiseEvent R_Before_Open_Form(loTargetForm, loParameter)


            'raise access popup
            RaiseEvent R_Access_PopUp_Form(lcAccess)

            If loTargetForm IsNot Nothing Then
                'Check kalau lagi inquiry form, argibackground locking-nya lagi di inquiry -> ubah akses khusus PopUp adalah V, agar muncul mode inquiry dan bisa langsung abort
                If CType(Me.FindForm(), R_FormBase).R_IsInquiryForm Then
                    lcAccess = "V"
                End If

                Dim lExit As Boolean
                Dim loTargetFormAccess As R_IFormAccess
                loTargetFormAccess = CType(loTargetForm, R_IFormAccess)
                loTargetFormAccess._SetAccess(lcAccess)


                ' Validation starts from True. If the form sets it False, the GoTo leaves the Try,
                ' so the Finally block still unlocks and disposes before the error check at
                ' ExitProg.
                lExit = True
                loTargetForm._ValidationOpenPopupForm(loParameter, lExit)
                If lExit = False Then
                    GoTo ExitProg
                End If

                If CType(Me.FindForm(), R_FormBase).R_IsInquiryForm Then
                    loTargetForm.R_InquiryOwner = CType(Me.FindForm(), R_FormBase)
                    loTargetForm._IsInquiryForm = True
                    loTargetForm._EnableControlInquiry()
                End If

                ' Reset to Nothing and Abort, so R_After_Open_Form is raised only if the pop-up
                ' itself sets OK or Cancel on the owner.
                CType(Me.FindForm(), R_FormBase).R_SetPopUpEntityResult(Nothing)
                CType(Me.FindForm(), R_FormBase).R_SetPopUpResult(Windows.Forms.DialogResult.Abort)

                'init popup form
                CType(loTargetForm, R_IFormBase)._InitFromMaster(loParameter, R_eFormModel.PopUp, Me, Nothing)

                If Not String.IsNullOrEmpty(_cTitle) Then
                    loTargetForm.Text = _cTitle
                End If

                'set owner
                loTargetForm._SetPopupOwner(CType(Me.FindForm(), R_FormBase))

                If _IsShowDialog Then
                    loTargetForm.Owner = Me.FindForm()
                    ' The owner's position is saved here and put back once the dialog closes.
                    If Me.FindForm() IsNot Nothing Then
                        loFormLocation = CType(Me.FindForm(), R_FormBase).Location
                    End If
                    loTargetForm.ShowDialog()
                    CType(Me.FindForm(), R_FormBase).Location = loFormLocation

                    ' On the modal path the unlock is done here, after the dialog closes; other
                    ' exits before this point unlock in the Finally block.
                    If _lWithLock Then
                        CType(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
                        lLocked = False
                    End If

                    'ditaruh di sini supaya user enggak bingung, kalau After_Open_Form mengandung message

                    Dim loForm As R_FormBase

                    loForm = CType(Me.FindForm(), R_FormBase)
                    ' Only OK or Cancel raise the event; any other result, including the Abort set
                    ' before the show, skips it.
                    If loForm.R_PopUpResult = Windows.Forms.DialogResult.OK OrElse loForm.R_PopUpResult = Windows.Forms.DialogResult.Cancel Then
                        _After_Open_Form((loForm.R_PopUpResult), (loForm.R_PopUpEntityResult))
                    End If
                    loForm = Nothing
                Else
                    ' On the modeless path, lLocked is cleared so the Finally block leaves the
                    ' lock held while the pop-up is open. Because R_IsShowDialog is False, the
                    ' form is not disposed there either.
                    Me.FindForm().Enabled = False
                    loTargetForm.Show()
                    lLocked = False
                End If

            End If

        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If lLocked Then
                lLocked = False
                CType(Me.FindForm(), R_FormBase).R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
            End If
            If _IsShowDialog Then
                If loTargetForm IsNot Nothing Then
                    loTargetForm.R_Dispose()
                    loTargetForm = Nothing
                End If
            End If

        End Try

ExitProg:

        ' Errors from any step, including taking the lock, are shown by the owning form, which the
        ' cast assumes is an R_FormBase.
        If loEx.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub
    ''' <summary>
    ''' Raises R_After_Open_Form on demand; being Friend, it lets other code in this assembly report
    ''' a pop-up result through this button.
    ''' </summary>
    Friend Sub _After_Open_Form(ByVal poPopupResult As System.Windows.Forms.DialogResult, ByVal poPopupEntityResult As Object)
        RaiseEvent R_After_Open_Form((poPopupResult), (poPopupEntityResult))
    End Sub
#End Region

#Region "New"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region
End Class
