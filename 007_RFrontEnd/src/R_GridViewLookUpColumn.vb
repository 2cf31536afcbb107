' A Telerik browse grid column that adds add/edit flags, a resource id and a title. Every property
' reads and writes only its own field. None of the values is passed to the base column, so their
' use lies with code that reads this column.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewLookUpColumn
    Inherits GridViewBrowseColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    ''' <summary>
    ''' Starting values agree with DefaultValue(False), so unchanged flags are not serialized.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' Nothing by default, matching the DefaultValue(CType(Nothing, String)) on R_Title, so an
    ''' empty title is not written out by the designer.
    ''' </summary>
    Private _Title As String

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

    <DefaultValue(CType(Nothing, String))>
    <Category("Sollania FrontEnd Library")>
    Public Property R_Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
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

End Class
