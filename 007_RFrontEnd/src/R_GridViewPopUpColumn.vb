' A Telerik browse grid column that adds add/edit flags, a resource id, a title, a tooltip switch,
' a maximum length and a character casing. Every property reads and writes only its own private
' field. None of them is applied to the base column or an editor here, so any effect comes from
' code that reads the column. MaxLength is declared Overloads, which hides any same-named base
' member when accessed through this type.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewPopUpColumn
    Inherits GridViewBrowseColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    ''' <summary>
    ''' Nothing by default, matching the DefaultValue on R_Title.
    ''' </summary>
    Private _Title As String
    ''' <summary>
    ''' False by default, in agreement with DefaultValue(False) on R_WithToolTip.
    ''' </summary>
    Private _WithToolTip As Boolean = False
    ''' <summary>
    ''' The 32767 here must match DefaultValue(32767) on MaxLength, or the designer would serialize
    ''' an unchanged value.
    ''' </summary>
    Private _MaxLength As Integer = 32767
    Private _ColumnCharacterCasing As CharacterCasing = CharacterCasing.Normal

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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    <Browsable(True)>
    <Description("Set true if want to display tooltip.")>
    Public Property R_WithToolTip() As Boolean
        Get
            Return _WithToolTip
        End Get
        Set(ByVal value As Boolean)
            _WithToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' Only the field is updated; no editor length is set in this class.
    ''' </summary>
    <DefaultValue(32767)>
    <Category("Sollania FrontEnd Library")>
    <Browsable(True)>
    <Description("Set max length character on textbox.")>
    Public Overloads Property MaxLength() As Integer
        Get
            Return _MaxLength
        End Get
        Set(ByVal value As Integer)
            _MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Stores one of the WinForms CharacterCasing values. Normal, the default, leaves text
    ''' unchanged when a consumer applies it.
    ''' </summary>
    <DefaultValue(CharacterCasing.Normal)>
    <Category("Sollania FrontEnd Library")>
    <Browsable(True)>
    <Description("Set character casing on textbox.")>
    Public Property ColumnCharacterCasing() As CharacterCasing
        Get
            Return _ColumnCharacterCasing
        End Get
        Set(ByVal value As CharacterCasing)
            _ColumnCharacterCasing = value
        End Set
    End Property

End Class
