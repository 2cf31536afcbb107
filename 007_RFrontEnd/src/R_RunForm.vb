''' <summary>
''' Designer component that keeps a title and exposes two events, R_Before_Open_Form and
''' R_Access_Run_Form, which outside code fires through _BeforeOpenForm and _AccessOpenForm. Both
''' events pass their arguments ByRef, so a handler can replace the target form, the parameter or
''' the access detail, and the caller reads the changed values back. The container constructor
''' registers the component so that it is disposed along with its owning container. R_TargetForm and
''' R_TargetObject are marked obsolete, are hidden from the property grid, and are not read by
''' anything shown here.
''' </summary>
Public Class R_RunForm
    Inherits System.ComponentModel.Component

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's own parameterless constructor, so InitializeComponent runs
        ' before the component is added to the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The inner container is disposed only on an explicit Dispose, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally, so the base cleanup still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    Private _cTitle As String
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set title form")> _
    Public Property R_Title As String
        Get
            Return _cTitle
        End Get
        Set(ByVal value As String)
            _cTitle = value
        End Set
    End Property

    Private _cTargetForm As String
    <System.ComponentModel.Browsable(False)> _
    <System.Obsolete("No use again")> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set target form name")> _
    Public Property R_TargetForm As String
        Get
            Return _cTargetForm
        End Get
        Set(ByVal value As String)
            _cTargetForm = value
        End Set
    End Property

    Private _cTargetObject As Object
    <System.ComponentModel.Browsable(False)> _
     <System.Obsolete("No use again")> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set target form object")> _
    Public Property R_TargetObject As Object
        Get
            Return _cTargetObject
        End Get
        Set(ByVal value As Object)
            _cTargetObject = value
        End Set
    End Property

    Public Event R_Before_Open_Form(ByRef poTargetForm As R_FormBase, ByRef poParameter As Object)
    Public Event R_Access_Run_Form(ByRef pcAccessDetail As String)

    ''' <summary>
    ''' With no handler attached, poTargetForm and poParam come back unchanged.
    ''' </summary>
    Public Sub _BeforeOpenForm(ByRef poTargetForm As R_FormBase, ByRef poParam As Object)
        RaiseEvent R_Before_Open_Form(poTargetForm, poParam)
    End Sub

    ''' <summary>
    ''' A handler can rewrite pcAccessDetail, and the caller sees the new value after this returns.
    ''' </summary>
    Public Sub _AccessOpenForm(ByRef pcAccessDetail As String)
        RaiseEvent R_Access_Run_Form(pcAccessDetail)
    End Sub

End Class
