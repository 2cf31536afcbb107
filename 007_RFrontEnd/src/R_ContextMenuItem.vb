' A plain holder for one context menu item's settings, with no behavior beyond storing values: a
' name, a caption, an enabled flag and a resource id offered through R_IResourceLanguage. Each
' property reads and writes its own backing field directly.
Imports System.ComponentModel

Public Class R_ContextMenuItem
    Implements R_IResourceLanguage

    Dim _Name As String
    Dim _Text As String = "New Context Menu Item"
    Dim _Enabled As Boolean = True
    Dim _ResourceId As String

    <Category("Sollania FrontEnd Library")>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(val As String)
            _Name = val
        End Set

    End Property

    <Category("Sollania FrontEnd Library")>
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(val As String)
            _Text = val
        End Set

    End Property

    ''' <summary>
    ''' DefaultValue(True) agrees with the field's initial value, so the designer writes Enabled out
    ''' only when it has been turned off.
    ''' </summary>
    <Category("Sollania FrontEnd Library")>
    <DefaultValue(True)>
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(val As Boolean)
            _Enabled = val
        End Set

    End Property

    <Category("Sollania Resource Language")>
    <Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(ByVal value As String)
            _ResourceId = value
        End Set
    End Property
End Class
