' Provides a small "..." button that opens a lookup form and copies the chosen values back into
' linked text boxes. A click raises R_Before_Open_Form so a handler can supply the form and a
' parameter. These are passed to the form through _InitFromMaster with this button, and the form
' is shown modally while the owning form is disabled. When the result object comes back through
' the R_ILookUpAndFindButton callback, the properties named by R_Field_Value and
' R_Field_Description are read by reflection into the value and description boxes, and then
' R_Return_LookUp is raised. Errors in either path are gathered into an R_Exception and shown by
' the owning form.
Option Compare Text

Imports System.ComponentModel
Imports System.Reflection
Imports R_Common

Public Partial Class R_LookUp
    Inherits R_RadButton
    Implements R_FrontEnd.R_ILookUpAndFindButton
#Region "variable"
    ''' <summary>
    ''' Target box for the value; when it is Nothing, or _FieldValue is empty, the value step of the
    ''' return is skipped.
    ''' </summary>
    Private _ObjectValue As R_RadTextBox = Nothing
    Private _ObjectDescription As R_RadTextBox = Nothing

    ''' <summary>
    ''' Property name read from the returned object, matched case-insensitively after trimming; the
    ''' same rule applies to _FieldDescription.
    ''' </summary>
    Private _FieldValue As String = ""
    Private _FieldDescription As String = ""

    ''' <summary>
    ''' Used as the lookup form's caption only when it is neither Nothing nor empty.
    ''' </summary>
    Private _cTitle As String

    Private _OverrideText As Boolean = False

    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Public Event R_Return_LookUp(ByVal poReturnObject As Object)
#End Region
#Region "property"
    <Category("Sollania FrontEnd Library")> _
    Public Property R_TextBox_Value() As R_RadTextBox
        Get
            Return _ObjectValue
        End Get
        Set(ByVal value As R_RadTextBox)
            _ObjectValue = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")> _
    Public Property R_TextBox_Description() As R_RadTextBox
        Get
            Return _ObjectDescription
        End Get
        Set(ByVal value As R_RadTextBox)
            _ObjectDescription = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")> _
    Public Property R_Field_Value() As String
        Get
            Return _FieldValue
        End Get
        Set(value As String)
            _FieldValue = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")> _
    Public Property R_Field_Description() As String
        Get
            Return _FieldDescription
        End Get
        Set(value As String)
            _FieldDescription = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")> _
    <Description("if true default text is resources ID")> _
    <Browsable(True)> _
    <DefaultValue(False)> _
    Public Property R_OverrideText As Boolean
        Get
            Return _OverrideText
        End Get
        Set(value As Boolean)
            _OverrideText = value
            ' Switching back to False restores the default "..." caption and 30x20 size; setting
            ' True changes nothing until EndInit runs.
            If _OverrideText = False Then
                Me.Text = "..."
                Me.Size = New Size(30, 20)
            End If
        End Set
    End Property

#End Region
    <Category("Sollania FrontEnd Library")> _
    <Description("Set title form")> _
    <Browsable(True)> _
    Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(Value As String)
            _cTitle = Value
        End Set
    End Property
#Region "Method"
    ''' <summary>
    ''' Callback for the lookup form's result. The owner is re-enabled first, so it is usable even
    ''' if a field read fails. The value is filled before the description, so an error on the value
    ''' stops both the description and the R_Return_LookUp event.
    ''' </summary>
    Private Sub _ReturnLookUpAndFind(ByVal poReturnObject As Object) Implements R_FrontEnd.R_ILookUpAndFindButton._ReturnLookUpAndFind
        Dim lcResult As String
        Dim loEx As New R_Exception
        Try
            Me.FindForm.Enabled = True
            If _ObjectValue IsNot Nothing AndAlso _FieldValue <> "" Then
                ' The returned Object is converted implicitly to String. A missing property and a
                ' property whose value is Nothing both come back as Nothing, and both raise error
                ' EFC051 formatted with the field name.
                lcResult = getPropertyValueFromObject(poReturnObject, _FieldValue)

                If lcResult Is Nothing Then
                    Throw New Exception(String.Format(R_ExternalException.R_GetClassError("EFC051", "", "", "").ErrDescp, _FieldValue))
                End If

                _ObjectValue.Focus()
                _ObjectValue.Text = lcResult

            End If

            If _ObjectDescription IsNot Nothing AndAlso _FieldDescription <> "" Then
                lcResult = getPropertyValueFromObject(poReturnObject, _FieldDescription)

                If lcResult Is Nothing Then
                    Throw New Exception(String.Format(R_ExternalException.R_GetClassError("EFC051", "", "", "").ErrDescp, _FieldDescription))
                End If

                ' The description box is unlocked only while it receives focus and text, and it
                ' always ends read-only, whatever its state before.
                _ObjectDescription.ReadOnly = False
                _ObjectDescription.Focus()
                _ObjectDescription.Text = lcResult
                _ObjectDescription.ReadOnly = True
            End If
            RaiseEvent R_Return_LookUp(poReturnObject)

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Shown only when the button still sits on a form; the cast assumes that form is an
        ' R_FormBase.
        If Me.FindForm IsNot Nothing AndAlso loEx.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

    ''' <summary>
    ''' Scans the public properties for the first whose trimmed, lowercased name equals the trimmed,
    ''' lowercased request, so " Name " matches a property called NAME. Returns Nothing when none
    ''' matches; a Nothing poObject throws on GetType, and the caller catches that.
    ''' </summary>
    Private Function getPropertyValueFromObject(ByVal poObject As Object, ByVal pcProperty As String) As Object
        Dim loResult As Object = Nothing
        Dim loProperties() As System.Reflection.PropertyInfo

        Dim loTypeInfo As Type = poObject.GetType
        loProperties = loTypeInfo.GetProperties

        For Each loInfo As PropertyInfo In loProperties
            If loInfo.Name.Trim.ToLower = pcProperty.Trim.ToLower Then
                loResult = loInfo.GetValue(poObject, Nothing)
                Exit For
            End If
        Next
        Return loResult

    End Function

    ''' <summary>
    ''' Handlers of R_Before_Open_Form set the form ByRef; if none does, the click does nothing. The
    ''' Finally block always re-enables the owner and disposes the lookup form, whether ShowDialog
    ''' returned or something threw.
    ''' </summary>
    Private Sub R_LookUp_Click(sender As Object, e As EventArgs) Handles Me.Click
        Dim loTargetForm As R_FormBase = Nothing
        Dim parameter As Object = Nothing
        Dim loEx As New R_Exception
        Try
            'raise before
            RaiseEvent R_Before_Open_Form(loTargetForm, parameter)

            If loTargetForm IsNot Nothing Then
                loTargetForm.Owner = Me.FindForm()
                loTargetForm.StartPosition = FormStartPosition.CenterScreen

                If Not String.IsNullOrEmpty(_cTitle) Then
                    loTargetForm.Text = _cTitle
                End If

                CType(loTargetForm, R_IFormBase)._InitFromMaster(parameter, R_eFormModel.LookUp, Me, Nothing)

                ' Disabled just before the modal show; both _ReturnLookUpAndFind and the Finally
                ' block set it back.
                Me.FindForm().Enabled = False
                loTargetForm.ShowDialog()
            End If
        Catch ex As Exception
            loEx.Add(ex)
        Finally
            If Me.FindForm() IsNot Nothing Then
                Me.FindForm().Enabled = True
            End If
            If loTargetForm IsNot Nothing Then
                loTargetForm.R_Dispose()
                loTargetForm = Nothing
            End If
        End Try

        If loEx.Haserror Then
            CType(Me.FindForm(), R_FormBase).R_DisplayException(loEx)
        End If
    End Sub

#End Region
#Region "New"

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        'apply look n feel
        Me.Text = "..."
        ' Default look is a "..." caption on a 30x20 button, which EndInit and R_OverrideText
        ' reapply when R_OverrideText is False.
        Me.Size = New Size(30, 20)
    End Sub
#End Region

    ''' <summary>
    ''' After designer initialisation, at run time with R_OverrideText set, the caption comes from
    ''' setTextLanguageBased. When R_OverrideText is False, the default caption and size are
    ''' restored. In design mode with it True, the designer's text is kept.
    ''' </summary>
    Public Overrides Sub EndInit()
        MyBase.EndInit()

        If Not Me.DesignMode And _OverrideText Then
            Me.setTextLanguageBased(Me)
        Else
            If _OverrideText = False Then
                Me.Text = "..."
                Me.Size = New Size(30, 20)
            End If
        End If
    End Sub

End Class
