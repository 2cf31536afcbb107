' A Telerik color grid column that carries add/edit enable flags and a resource id. Callers read
' these through R_IEnableGridViewColumn and R_IResourceLanguage, and every property simply stores
' its value.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewColorColumn
    Inherits GridViewColorColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    ''' <summary>
    ''' Defaults of False match the DefaultValue(False) attributes, so the designer skips them until
    ''' they are set.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    ''' <summary>
    ''' Nothing until assigned; the class itself never reads it.
    ''' </summary>
    Private _ResourceId As String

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

End Class
