' A Telerik hyperlink grid column that adds add/edit flags, a resource id and a maximum length. It
' also shadows ReadOnly with a field-backed copy that is pushed to the base. Apart from ReadOnly,
' the properties only store values for other code to read.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewHyperlinkColumn
    Inherits GridViewHyperlinkColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' Only stored. This class does not apply the limit to any editor, and 32767 matches the
    ''' DefaultValue on R_MaxLength.
    ''' </summary>
    Private _MaxLength As Integer = 32767
    Private _ReadOnly As Boolean = False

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

    <DefaultValue(32767)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    <Description("Set true if input only accept single byte character.")>
    Public Property R_MaxLength() As Integer
        Get
            Return _MaxLength
        End Get
        Set(ByVal value As Integer)
            _MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Writes go to the field and the base column, while reads come from the field. A change made
    ''' through a base-typed reference is therefore not reported here.
    ''' </summary>
    <Browsable(True)>
    <DefaultValue(False)>
    Public Overloads Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal value As Boolean)
            _ReadOnly = value
            ' Pushing the value to the base is what actually makes the column read-only in the
            ' grid.
            MyBase.ReadOnly = _ReadOnly
        End Set
    End Property
End Class
