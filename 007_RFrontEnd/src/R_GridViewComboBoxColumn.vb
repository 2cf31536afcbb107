' A Telerik combo box grid column that keeps its own copies of AutoCompleteMode and DropDownStyle
' and pushes each change to the base column. It also adds add/edit flags, a resource id and a
' limit-to-list switch. The constructors copy the field defaults into the base, so base and fields
' agree from construction on. The shadowing getters return the fields, so a change made through a
' reference typed as the base class is not seen through these properties.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls

Imports Telerik.WinControls.UI

Public Class R_GridViewComboBoxColumn
    Inherits GridViewComboBoxColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' SuggestAppend here must stay in step with the DefaultValue on AutoCompleteMode. Otherwise
    ''' the designer would treat the starting value as a change.
    ''' </summary>
    Private _AutoComplete As AutoCompleteMode = AutoCompleteMode.SuggestAppend
    ''' <summary>
    ''' Only stored. Nothing in this class applies it to the editor.
    ''' </summary>
    Private _Limit As Boolean = True
    Private _DropDownStyle As RadDropDownStyle = RadDropDownStyle.DropDownList

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD As Boolean Implements R_IEnableGridViewColumn.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            _ADD = value
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableGridViewColumn.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            _EDIT = value
        End Set
    End Property

    <Category("Sollania Resource Language")>
    <Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(value As String)
            _ResourceId = value
        End Set
    End Property

    ''' <summary>
    ''' Declared Overloads so it hides the base property of the same name. Writes go to both the
    ''' field and the base, while reads come from the field.
    ''' </summary>
    <Browsable(True)>
    <DefaultValue(AutoCompleteMode.SuggestAppend)>
    Public Overloads Property AutoCompleteMode() As AutoCompleteMode
        Get
            Return _AutoComplete
        End Get
        Set(value As AutoCompleteMode)
            _AutoComplete = value
            ' Without this the editor would keep the base setting while the getter reported the
            ' new one.
            MyBase.AutoCompleteMode = value
        End Set
    End Property

    <Browsable(True)>
    <DefaultValue(True)>
    <Description("Set True if limit the input from the list")>
    <Category("Sollania FrontEnd Library")>
    Public Property R_LimitToList() As Boolean
        Get
            Return _Limit
        End Get
        Set(ByVal value As Boolean)
            _Limit = value
        End Set
    End Property

    ''' <summary>
    ''' The constructors copy DropDownList to the base. After that the base style changes only through
    ''' this setter.
    ''' </summary>
    <Browsable(True)>
    <DefaultValue(RadDropDownStyle.DropDownList)>
    Public Overloads Property DropDownStyle() As RadDropDownStyle
        Get
            Return _DropDownStyle
        End Get
        Set(value As RadDropDownStyle)
            _DropDownStyle = value
            MyBase.DropDownStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Field initializers have already run when this body executes, so the base receives
    ''' SuggestAppend and DropDownList.
    ''' </summary>
    Public Sub New()
        MyBase.AutoCompleteMode = _AutoComplete
        MyBase.DropDownStyle = _DropDownStyle
    End Sub

    ''' <summary>
    ''' Both parameters go to the base constructor unchanged. The same two defaults are then copied,
    ''' so either constructor leaves the base matching the fields.
    ''' </summary>
    Public Sub New(pcParam1 As String, pcParam2 As String)
        MyBase.New(pcParam1, pcParam2)
        MyBase.AutoCompleteMode = _AutoComplete
        MyBase.DropDownStyle = _DropDownStyle
    End Sub


End Class
