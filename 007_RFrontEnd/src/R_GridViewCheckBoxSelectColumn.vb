''' <summary>
''' Create special checkbox column type, with checkbox as true and false that will not make any changes in entity
''' </summary>
Public Class R_GridViewCheckBoxSelectColumn
    Inherits Telerik.WinControls.UI.GridViewCheckBoxColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    ''' <summary>
    ''' Backing field for R_EnableADD. Its False initial value matches the DefaultValue attribute,
    ''' so the designer treats False as the default.
    ''' </summary>
    Private _ADD As Boolean = False
    <ComponentModel.DefaultValue(False)>
    <ComponentModel.Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD() As Boolean Implements R_IEnableGridViewColumn.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            _ADD = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field for R_EnableEDIT, also initialised to False to match its DefaultValue
    ''' attribute.
    ''' </summary>
    Private _EDIT As Boolean = False
    <ComponentModel.DefaultValue(False)>
    <ComponentModel.Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableGridViewColumn.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            _EDIT = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until a resource id is assigned; this class applies no default.
    ''' </summary>
    Private _ResourceId As String
    ''' <summary>
    ''' Set Resource Id for this coontorl
    ''' </summary>
    <System.ComponentModel.Category("Sollania Resource Language")>
    <System.ComponentModel.Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId() As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(ByVal value As String)
            _ResourceId = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' With OnValueChange, a checkbox change is committed as soon as the value changes instead
        ' of when the editor closes. Both constructors set it, so the behavior does not depend on
        ' which one is used.
        Me.EditMode = Telerik.WinControls.UI.EditMode.OnValueChange
    End Sub

    Public Sub New(pcParam1 As String, pcParam2 As String)
        ' Both strings are forwarded unchanged to the base GridViewCheckBoxColumn constructor
        ' before the edit mode is set.
        MyBase.New(pcParam1, pcParam2)
        Me.EditMode = Telerik.WinControls.UI.EditMode.OnValueChange
    End Sub
End Class
