' Opens a child popup form when the menu item is clicked. The click closes the dropdown,
' optionally locks the parent's sub-detail, and raises R_Before_Open_Form, whose handler may
' supply the child form and entity. It then raises R_Access_PopUp_Form with the access string. A
' supplied child gets that access, the entity and the popup model, and is shown either modally or
' modelessly. A modal child unlocks the parent when it closes and raises R_After_Open_Form when
' the result is OK or Cancel. A modeless child disables the parent and ties the unlock to its
' FormClosed event. Exceptions are collected and shown by the parent form.
Imports Telerik.WinControls.UI
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports System.ComponentModel
Public Class R_RadMenuPopupItem
    Inherits R_RadMenuButtonItem
    Implements R_IPopup

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region
    ''Property R_IPopup 
    Private _lWithLock As Boolean = False
    ''' <summary>
    ''' When True, the click locks the parent's sub-detail and takes the access list from the
    ''' parent's R_AccessDetail instead of the default list.
    ''' </summary>
    <Bindable(False)>
    <Browsable(True)>
    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set this to True if you want to use locking before opening PopUp Form")> _
    Public Property R_WithLock() As Boolean Implements R_IPopup.R_WithLock
        Get
            Return _lWithLock
        End Get
        Set(ByVal value As Boolean)
            _lWithLock = value
        End Set
    End Property

    Private _cTitle As String
    ''' <summary>
    ''' Applied to the child only when not empty; otherwise the child keeps its own caption.
    ''' </summary>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set title form")> _
    Public Property R_Title() As String Implements R_IPopup.R_Title
        Get
            Return _cTitle
        End Get
        Set(ByVal value As String)
            _cTitle = value
        End Set
    End Property

    Private _IsShowDialog As Boolean = True
    ''' <summary>
    ''' True by default, which makes the popup modal.
    ''' </summary>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set show dialog form")> _
    <DefaultValue(True)> _
    Public Property R_IsShowDialog() As Boolean Implements R_IPopup.R_IsShowDialog
        Get
            Return _IsShowDialog
        End Get
        Set(ByVal value As Boolean)
            _IsShowDialog = value
        End Set
    End Property

    ''Get first
    Public Event R_Before_Open_Form As R_IPopup.R_Before_Open_FormEventHandler Implements R_IPopup.R_Before_Open_Form
    ''Get second
    Public Event R_Access_PopUp_Form As R_IPopup.R_Access_PopUp_FormEventHandler Implements R_IPopup.R_Access_PopUp_Form
    ''Get last
    Public Event R_After_Open_Form As R_IPopup.R_After_Open_FormEventHandler Implements R_IPopup.R_After_Open_Form


    Private Sub R_RadMenuPopupItem_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        R_PopUp_Click()
    End Sub

    Private Sub R_PopUp_Click()
        Dim loChild As R_FormBase = Nothing
        Dim loEntity As Object = Nothing
        ' Default access list, used unless R_WithLock replaces it with the parent's detail access.
        Dim lcAccess As String = "A,U,D,P,V"
        Dim loException As New R_Common.R_Exception
        ' Records whether an unlock is still owed. It is cleared once that duty is done or handed
        ' to FormClosed, so the check after the Try unlocks at most once, including after an
        ' exception.
        Dim llLocked As Boolean = False

        Try
            _ClosePopupDropDownButton()

            ' The parent's sub-detail is locked before any event is raised. It is unlocked when the
            ' child closes, or at the end of this method if no child opens.
            If _lWithLock Then
                R_FormParent.R_LockUnlockSubDetail(R_eLockUnlock.Lock)
                llLocked = True
                ' CType requires the parent form to implement R_IFormAccess.
                lcAccess = CType(R_FormParent, R_IFormAccess).R_AccessDetail
            End If

            RaiseEvent R_Before_Open_Form(loChild, loEntity)
            RaiseEvent R_Access_PopUp_Form(lcAccess)


            ' If no handler of R_Before_Open_Form supplies a form, loChild stays Nothing and
            ' nothing opens.
            If loChild Is Nothing = False Then
                CType(loChild, R_IFormAccess)._SetAccess(lcAccess)
                ' Clears the parent's entity result before the child opens, so a result from an
                ' earlier popup is not read as this one's.
                R_FormParent.R_SetPopUpEntityResult(Nothing)
                loChild._InitFromMasterItem(loEntity, R_eFormModel.PopUp, Me, Nothing)
                If Not String.IsNullOrEmpty(_cTitle) Then
                    loChild.Text = _cTitle
                End If
                loChild._SetPopupOwner(R_FormParent)
                If _IsShowDialog Then
                    CType(loChild, Form).Owner = R_FormParent
                    ' Owner keeps the child above the parent; ShowDialog blocks until the child
                    ' closes.
                    CType(loChild, Form).ShowDialog()
                    If llLocked Then
                        llLocked = False
                        R_FormParent.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
                    End If
                    With R_FormParent
                        ' Results other than OK or Cancel raise no R_After_Open_Form.
                        If .R_PopUpResult = DialogResult.OK OrElse .R_PopUpResult = DialogResult.Cancel Then
                            _After_Open_Form(.R_PopUpResult, .R_PopUpEntityResult)
                        End If

                    End With
                Else
                    ' In modeless mode the parent is disabled; this method never re-enables it.
                    R_FormParent.Enabled = False
                    If llLocked Then
                        ' The unlock moves to the child's FormClosed event, and llLocked is
                        ' cleared below so the final check does not unlock while the child is
                        ' still open.
                        AddHandler CType(loChild, Form).FormClosed, Sub(s, ev) R_FormParent.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
                    End If
                    CType(loChild, Form).Show()
                    llLocked = False
                End If
            End If

        Catch ex As Exception
            ' Exceptions are collected rather than rethrown, so the unlock and display steps below
            ' still run.
            loException.Add(ex)
        End Try

        ' Reached with llLocked still set when no child opened or when an exception occurred
        ' before the hand-off.
        If llLocked Then
            R_FormParent.R_LockUnlockSubDetail(R_eLockUnlock.Unlock)
        End If

        If loException.Haserror Then
            R_FormParent.R_DisplayException(loException)
        End If
    End Sub

    ''' <summary>
    ''' Friend implementation of R_IPopup._After_Open_Form that raises R_After_Open_Form. The modal
    ''' path calls it, and it can also be reached through the interface within the assembly.
    ''' </summary>
    Friend Shadows Sub _After_Open_Form(poPopupResult As System.Windows.Forms.DialogResult, poPopupEntityResult As Object) Implements R_IPopup._After_Open_Form
        RaiseEvent R_After_Open_Form(poPopupResult, poPopupEntityResult)
    End Sub
End Class
