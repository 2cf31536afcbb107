' A Telerik multi-column combo box grid column that adds add/edit flags, a resource id and an
' array of column entries. Each entry pairs a column name with a resource id. The properties only
' store values; nothing here applies the entries to the drop-down.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewMultiComboBoxColumn
    Inherits GridViewMultiComboBoxColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' Nothing until R_Column is assigned, so readers must handle a missing array as well as an
    ''' empty one.
    ''' </summary>
    Private _Column As R_GridViewMultiColumn()

    ''' <summary>
    ''' Does no work of its own; the base constructor sets up the column.
    ''' </summary>
    Public Sub New()

    End Sub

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

    <Category("Sollania FrontEnd Library")>
    Public Property R_Column As R_GridViewMultiColumn()
        Get
            Return _Column
        End Get
        Set(value As R_GridViewMultiColumn())
            _Column = value
        End Set
    End Property


End Class

''' <summary>
''' A plain holder for one entry of R_Column. Both auto-properties start as Nothing.
''' </summary>
Public Class R_GridViewMultiColumn

    Public Property R_ColumnName As String
    Public Property R_ResourceId As String

End Class
