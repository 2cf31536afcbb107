' Provides an OK/Cancel user control that sits on popup forms and returns their outcome. Either
' button first raises R_ValidationPopUpResult, which can veto the close. OK then raises
' R_SetPopUpResult to collect a result object. The outcome goes to a recipient chosen by the host
' form's model: the popup owner for PopUp and Email, the grid lookup for PopUpGrid. The host form
' is then closed. On failure, PopUp and Email owners receive Abort and the error is shown through
' the host form, which must implement R_IFormBase and, for those models, be an R_FormBase.
Imports R_FrontEnd.Helpers
Imports R_Common
Imports System.ComponentModel
Imports R_FrontEnd.DataSource.Display
Imports System.Drawing
Imports System.Windows.Forms
Imports R_CommonFrontBackAPI

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadButton))> _
Public Class R_ReturnPopUp
    Inherits UserControl
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' Handlers hand back the result through the ByRef argument; leaving it Nothing means no entity
    ''' result is sent.
    ''' </summary>
    Public Delegate Sub R_SetPopUpResultEventHandler(ByRef poEntityResult As Object)
    Public Event R_SetPopUpResult As R_SetPopUpResultEventHandler

    ''' <summary>
    ''' A handler sets plCancel to True to keep the form open; poResult tells it which button was
    ''' pressed.
    ''' </summary>
    Public Delegate Sub R_ValidationPopUpResultEventHandler(ByRef plCancel As Boolean, ByVal poResult As DialogResult)
    Public Event R_ValidationPopUpResult As R_ValidationPopUpResultEventHandler

    <Category("Sollania FrontEnd Library"), Description("Button OK on R_ReturnPopUp")>
    <Browsable(False)>
    Public ReadOnly Property R_OKButton() As R_RadButton
        Get
            Return Me.btnOk
        End Get
    End Property

    <Category("Sollania FrontEnd Library"), Description("Button Cancel on R_ReturnPopUp")>
    <Browsable(False)>
    Public ReadOnly Property R_CancelButton() As R_RadButton
        Get
            Return btnCancel
        End Get
    End Property

    ''' <summary>
    ''' 10 is Right (8) Or Bottom (2), the anchor the constructor sets.
    ''' </summary>
    <DefaultValue(10)>
    Public Overrides Property Anchor As System.Windows.Forms.AnchorStyles
        Get
            Return MyBase.Anchor
        End Get
        Set(value As System.Windows.Forms.AnchorStyles)
            MyBase.Anchor = value
        End Set
    End Property

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Dim loEx As New R_Exception
        Dim loFormModel As R_eFormModel
        Dim loRtn As Object
        Dim llCancel As Boolean

        Try
            loRtn = Nothing

            ' llCancel starts False, so the flow continues when no handler is attached.
            RaiseEvent R_ValidationPopUpResult(llCancel, System.Windows.Forms.DialogResult.OK)

            If llCancel = True Then
                Exit Sub
            End If

            RaiseEvent R_SetPopUpResult(loRtn)

            Dim loForm = DirectCast(Me.FindForm, R_IFormBase)
            loFormModel = loForm._getFormModel()

            ' For PopUp the owner receives the entity result through R_Utility.Clone before the OK
            ' result, while Email hands over the object itself.
            If (loFormModel = R_eFormModel.PopUp) Then
                If loRtn IsNot Nothing Then
                    DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpEntityResult(R_Utility.Clone(loRtn))
                End If

                DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpResult(System.Windows.Forms.DialogResult.OK)

            ElseIf (loFormModel = R_eFormModel.PopUpGrid) Then
                ' The grid lookup is called even when the result is Nothing.
                loForm._getGridLookUp.R_OnReturn_PopUp(DialogResult.OK, loRtn)

            ElseIf loFormModel = R_eFormModel.Email Then
                If loRtn IsNot Nothing Then
                    DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpEntityResult(loRtn)
                End If
                DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpResult(System.Windows.Forms.DialogResult.OK)
            End If

            ' Reached for every model, including ones matching no branch above.
            Me.FindForm.Close()

        Catch ex As Exception
            ' Owners of PopUp and Email forms still receive a result (Abort); the grid lookup is
            ' not notified.
            If loFormModel = R_eFormModel.PopUp Or loFormModel = R_eFormModel.Email Then
                DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpResult(System.Windows.Forms.DialogResult.Abort)
            End If

            loEx.Add(ex)
        End Try

        If loEx.Haserror = True Then
            DirectCast(Me.FindForm, R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Dim loEx As New R_Exception
        Dim loFormModel As R_eFormModel
        Dim llCancel As Boolean

        Try
            ' Same veto as for OK, but with Cancel as the reported result.
            RaiseEvent R_ValidationPopUpResult(llCancel, System.Windows.Forms.DialogResult.Cancel)

            If llCancel = True Then
                Exit Sub
            End If

            Dim loForm = DirectCast(Me.FindForm, R_IFormBase)
            loFormModel = loForm._getFormModel()

            ' Cancel never sends an entity result.
            If loFormModel = R_eFormModel.PopUp Or loFormModel = R_eFormModel.Email Then
                DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpResult(System.Windows.Forms.DialogResult.Cancel)
            ElseIf loFormModel = R_eFormModel.PopUpGrid Then
                loForm._getGridLookUp.R_OnReturn_PopUp(DialogResult.Cancel, Nothing)
            End If
            Me.FindForm.Close()

        Catch ex As Exception
            If loFormModel = R_eFormModel.PopUp Or loFormModel = R_eFormModel.Email Then
                DirectCast(Me.FindForm, R_FormBase).R_PopupOwner.R_SetPopUpResult(System.Windows.Forms.DialogResult.Abort)
            End If

            loEx.Add(ex)
        End Try

        If loEx.Haserror = True Then
            DirectCast(Me.FindForm, R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Keeps the control in the host form's lower right corner on resize.
        Me.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
    End Sub

    <System.Reflection.Obfuscation(Exclude:=True)>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    <System.Reflection.Obfuscation(Exclude:=True)>
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        ' Button captions come from the front-end message resource at run time only, so the
        ' designer keeps the design-time text.
        If Me.DesignMode() = False Then
            Me.btnCancel.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "Cancel", Nothing, "R_FrontEnd_msgrsc")
            Me.btnOk.Text = R_Utility.R_GetMessage(GetType(LanreNixResources.Resources_Dummy_Class), "MsgOK", Nothing, "R_FrontEnd_msgrsc")
        End If
    End Sub
End Class
