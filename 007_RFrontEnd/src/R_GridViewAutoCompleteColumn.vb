' A Telerik combo box grid column that adds add/edit enable flags, a resource id, a field name and
' a maximum length. Each property only reads and writes its own private field, and none of them is
' passed on to the base column. Any effect these values have comes from code that reads them
' through the R_IEnableGridViewColumn and R_IResourceLanguage interfaces or through this class.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewAutoCompleteColumn
    Inherits GridViewComboBoxColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    ''' <summary>
    ''' Both enable flags start False, matching their DefaultValue attributes, so the designer
    ''' writes them out only when they are set to True.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so readers of R_FieldName get "" when it was
    ''' never set.
    ''' </summary>
    Private _FieldName As String = ""
    ''' <summary>
    ''' Only stored. Nothing here applies it to the editor text, and the 200 matches the
    ''' DefaultValue on R_MaxLength.
    ''' </summary>
    Private _MaxLength As Integer = 200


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
    Public Property R_FieldName As String
        Get
            Return _FieldName
        End Get
        Set(ByVal value As String)
            _FieldName = value
        End Set
    End Property

    <DefaultValue(200)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_MaxLength As Integer
        Get
            Return _MaxLength
        End Get
        Set(ByVal value As Integer)
            _MaxLength = value
        End Set
    End Property

End Class
