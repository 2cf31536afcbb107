' A Telerik date/time grid column that adds a period mode, date bounds, add/edit flags and a
' resource id. Initialize builds the base FormatString from the period flag, or from the Format
' value and the culture in R_GlobalVar.CultureFormat. The constructors force a Short format and
' DateTime filtering. FormatString is computed only in Initialize, and the Format setter does not
' touch it. So Format and R_IsPeriod must be set before Initialize runs for their effect to show
' in the display format.
Option Compare Text
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewDateTimeColumn
    Inherits GridViewDateTimeColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    Private _Format As DateTimePickerFormat = DateTimePickerFormat.Short
    ''' <summary>
    ''' Only read by Initialize, where True switches the column to a year-month display.
    ''' </summary>
    Private _IsPeriod As Boolean
    ''' <summary>
    ''' Only stored here. With no initializer it starts at DateTime.MinValue and has no substitute
    ''' value, unlike the maximum.
    ''' </summary>
    Private _MinDate As DateTime
    ''' <summary>
    ''' An unset value is DateTime.MinValue (0001-01-01), which the R_MaxDate getter replaces.
    ''' </summary>
    Private _MaxDate As DateTime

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

    <Browsable(True)>
    <DefaultValue(DateTimePickerFormat.Short)>
    Public Overloads Property Format() As DateTimePickerFormat
        Get
            Return _Format
        End Get
        Set(value As DateTimePickerFormat)
            _Format = value
            MyBase.Format = value
        End Set
    End Property

    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_IsPeriod() As Boolean
        Get
            Return _IsPeriod
        End Get
        Set(ByVal value As Boolean)
            _IsPeriod = value
        End Set
    End Property

    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_MinDate As DateTime
        Get
            Return _MinDate
        End Get
        Set(ByVal value As DateTime)
            _MinDate = value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue matches what the getter returns for an unset field, so an untouched maximum
    ''' is not serialized.
    ''' </summary>
    <DefaultValue(GetType(DateTime), "12/31/9998")>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_MaxDate As DateTime
        Get
            ' An unset DateTime formats as "00010101" in the invariant culture. In that case
            ' 9998-12-31 is returned instead, and any other stored value is returned as is.
            If _MaxDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) = "00010101" Then
                Return DateTime.ParseExact("99981231", "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)
            Else
                Return _MaxDate
            End If
        End Get
        Set(ByVal value As DateTime)
            _MaxDate = value
        End Set
    End Property

    ''' <summary>
    ''' Both base Format and the field are set to Short, and filtering compares full date and time
    ''' values.
    ''' </summary>
    Public Sub New()
        _Format = DateTimePickerFormat.Short
        MyBase.Format = DateTimePickerFormat.Short
        MyBase.FilteringMode = GridViewTimeFilteringMode.DateTime
    End Sub

    ''' <summary>
    ''' Both parameters go to the base constructor unchanged. The same format and filtering setup
    ''' follows.
    ''' </summary>
    Public Sub New(pcParam1 As String, pcParam2 As String)
        MyBase.New(pcParam1, pcParam2)
        _Format = DateTimePickerFormat.Short
        MyBase.Format = DateTimePickerFormat.Short
        MyBase.FilteringMode = GridViewTimeFilteringMode.DateTime
    End Sub

    ''' <summary>
    ''' Runs the base initialization first and then overwrites the base FormatString.
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        If Me.R_IsPeriod Then
            ' This goes through the shadowing setter, so the field and the base both become
            ' Custom.
            Me.Format = DateTimePickerFormat.Custom
            ' A FormatString already supplied is kept; only a blank one gets the year-month
            ' pattern.
            If String.IsNullOrWhiteSpace(MyBase.FormatString) Then
                MyBase.FormatString = "{0: yyyy-MM }"
            End If
        Else
            If Me.Format = DateTimePickerFormat.Short Then
                ' String.Join puts spaces around the pattern. For ShortDatePattern "dd/MM/yyyy"
                ' the result is "{0: dd/MM/yyyy }", and the spaces inside the braces appear as
                ' literal spaces in the output.
                MyBase.FormatString = String.Join(" ", "{0:", R_GlobalVar.CultureFormat.DateTimeFormat.ShortDatePattern, "}")
            ElseIf Me.Format = DateTimePickerFormat.Long Then
                MyBase.FormatString = String.Join(" ", "{0:", R_GlobalVar.CultureFormat.DateTimeFormat.LongDatePattern, "}")
            ElseIf Me.Format = DateTimePickerFormat.Custom Then
                ' Custom without period mode joins date and time. With "dd/MM/yyyy" and "HH:mm"
                ' the result is "{0: dd/MM/yyyy HH:mm }". Any other Format value leaves
                ' FormatString as the base set it.
                MyBase.FormatString = String.Join(" ", "{0:", R_GlobalVar.CultureFormat.DateTimeFormat.ShortDatePattern, R_GlobalVar.CultureFormat.DateTimeFormat.ShortTimePattern, "}")
            End If
        End If
    End Sub
End Class
