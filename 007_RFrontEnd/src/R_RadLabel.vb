Imports System.ComponentModel
Imports Telerik.WinControls.UI

''' <summary>
''' Label of the library: font by R_FontType and, at run time, its text from the resource R_ResourceId.
''' </summary>
<ToolboxBitmap(GetType(RadLabel))>
Public Class R_RadLabel
    Inherits RadLabel
    Implements R_IResourceLanguage
    Implements R_IFontType

    ''' <summary>
    ''' Chains to the parameterless constructor, then adds the label to the given container so that
    ''' it is disposed along with the container's other components. A Nothing container is accepted
    ''' and simply skipped.
    ''' </summary>
    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then
            container.Add(Me)
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Private _ResourceId As String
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

    Private _FontType As R_FontTypeEnumeration.eFontType
    <Category("Sollania FrontEnd Library"), Description("Font type that will be used in current control.")>
    Public Property R_FontType As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)
            ' Each assignment stores the type and then applies the font at once through
            ' R_RadControlExt.setFont, with the label passed both as the control and as its
            ' R_IFontType. This includes the designer's own set-up.
            _FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property

    Private Sub R_RadLabel_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Runs only at run time, so the designer keeps showing the typed text. A label with an
        ' empty Text is left as it is.
        If Not DesignMode AndAlso Not String.IsNullOrEmpty(Me.Text) Then
            R_RadControlExt.setTextLanguageBased(Me, Me)
        End If
    End Sub
End Class
