' A Telerik text box grid column that adds add/edit flags, a resource id, an obsolete
' user-defined-type setting and three input switches (single-byte only, single quotes allowed,
' tooltip). Most properties only store values for code that reads this column. The exception is
' the R_UDT setter, which calls setMaxLengthUDTBase on the column when given a non-empty value.
' The class implements R_IUserDefineType in addition to the two interfaces used by the other
' columns.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewTextBoxColumn
    Inherits GridViewTextBoxColumn
    Implements R_IResourceLanguage, R_IUserDefineType, R_IEnableGridViewColumn

    ''' <summary>
    ''' Initial False values agree with the DefaultValue attributes, so unchanged flags are not
    ''' serialized.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' Nothing until R_UDT is assigned.
    ''' </summary>
    Private _UDT As String
    ''' <summary>
    ''' These three switches start False, matching their DefaultValue attributes, and are only
    ''' stored here.
    ''' </summary>
    Private _IsSingleByte As Boolean = False
    Private _AllowSingleQuote As Boolean = False
    Private _WithToolTip As Boolean = False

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

    <Category("Sollania Library")>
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
    ''' Marked obsolete and hidden from the property grid. It is still kept because
    ''' R_IUserDefineType requires it. Its TypeConverter supplies the values offered when it is
    ''' edited.
    ''' </summary>
    <Obsolete("Not used")>
    <Category("Sollania FrontEnd Library")>
    <TypeConverter(GetType(R_UserDefineTypeConverter))>
    <Description("User define type that will be used in current control, that will set maximum length of current control.")>
    <Browsable(False)>
    Public Property R_UDT As String Implements R_IUserDefineType.R_UDT
        Get
            Return _UDT
        End Get
        Set(value As String)
            _UDT = value
            ' Nothing or "" is stored without a call, so clearing the value makes no further
            ' setMaxLengthUDTBase call. Any non-empty value repeats the call, passing this column.
            If String.IsNullOrEmpty(_UDT) = False Then
                Me.setMaxLengthUDTBase(Me)
            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set true if input only accept single byte character.")>
    Public Property R_IsSingleByte() As Boolean
        Get
            Return _IsSingleByte
        End Get
        Set(ByVal value As Boolean)
            _IsSingleByte = value
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set true if allow single quote.")>
    Public Property R_AllowSingleQuote() As Boolean
        Get
            Return _AllowSingleQuote
        End Get
        Set(ByVal value As Boolean)
            _AllowSingleQuote = value
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set true if want to display tooltip.")>
    Public Property R_WithToolTip() As Boolean
        Get
            Return _WithToolTip
        End Get
        Set(ByVal value As Boolean)
            _WithToolTip = value
        End Set
    End Property

End Class
