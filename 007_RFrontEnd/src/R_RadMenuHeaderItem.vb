' A top-level menu item that carries a resource id for language text, a font type and a reference
' to its owning form. Both constructors stop the first BorderPrimitive child from painting when
' not in design mode. The owner calls R_SetFormParent to store the form, R_SetResourcesId to apply
' translated text and R_SetSizeItem to cap the layout size. Setting R_FontType reapplies the font
' at once.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives

Public Class R_RadMenuHeaderItem
    Inherits RadMenuItem
    Implements R_IFontType, R_IResourceLanguage, R_IRadItem

#Region "Variable"

    ''' <summary>
    ''' Key used by R_RadItemExt.setTextLanguageBased; assigning it changes nothing until
    ''' R_SetResourcesId runs.
    ''' </summary>
    Private _ResourceId As String
    Private _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.Reguler
    ''' <summary>
    ''' Stays Nothing until R_SetFormParent is called, so R_FormParent returns Nothing before that.
    ''' </summary>
    Private _FormParent As R_FormBase = Nothing

#End Region

#Region "Property"

    <Category("Sollania Resource Language")>
    <Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId() As String Implements R_FrontEnd.R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(value As String)
            _ResourceId = value
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <Description("Font type that will be used in current control.")>
    <DefaultValue(R_FontTypeEnumeration.eFontType.Reguler)>
    Public Property R_FontType() As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)

            _FontType = value

            ' The font is reapplied on every assignment, even when the value does not change.
            Call R_RadItemExt.setFont(Me, Me)
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <Browsable(False)>
    Public ReadOnly Property R_FormParent As R_FormBase Implements R_IRadItem.R_FormParent
        Get
            Return _FormParent
        End Get
    End Property

#End Region

#Region "Constructors"


    Sub New()
        MyBase.New()

        ' Only the first BorderPrimitive child is affected; if there is none, the item keeps its
        ' default look.
        If Not DesignMode Then
            Dim _lrChildren As Telerik.WinControls.RadElementCollection = Me.Children
            Dim _LinqResultCollection As Telerik.WinControls.RadElement = _lrChildren.Where(Function(x) TypeOf x Is BorderPrimitive).FirstOrDefault()
            Dim _DDLBDropDownButtonBorderPrimitive As BorderPrimitive = TryCast(_LinqResultCollection, BorderPrimitive)

            If _DDLBDropDownButtonBorderPrimitive IsNot Nothing Then
                _DDLBDropDownButtonBorderPrimitive.ShouldPaint = False
            End If

        End If
    End Sub

    Sub New(ByVal pcText As String)
        MyBase.New(pcText)

        If Not DesignMode Then
            Dim _lrChildren As Telerik.WinControls.RadElementCollection = Me.Children
            Dim _LinqResultCollection As Telerik.WinControls.RadElement = _lrChildren.Where(Function(x) TypeOf x Is BorderPrimitive).FirstOrDefault()
            Dim _DDLBDropDownButtonBorderPrimitive As BorderPrimitive = TryCast(_LinqResultCollection, BorderPrimitive)

            If _DDLBDropDownButtonBorderPrimitive IsNot Nothing Then
                _DDLBDropDownButtonBorderPrimitive.ShouldPaint = False
            End If

        End If
    End Sub

#Region "Override Initialize"

    ''' <summary>
    ''' Adds nothing to the base initialisation.
    ''' </summary>
    Protected Overrides Sub InitializeFields()
        MyBase.InitializeFields()
    End Sub

#End Region

#End Region

#Region "Methods"

    Public Sub R_SetFormParent(poFormParent As R_FormBase) Implements R_FrontEnd.R_IRadItem.R_SetFormParent
        _FormParent = poFormParent
    End Sub
    ''' <summary>
    ''' Set Language
    ''' </summary>
    Public Sub R_SetResourcesId() Implements R_IRadItem.R_SetResourcesId
        ' Replaces the item's text with the language-based text for R_ResourceId.
        Call R_RadItemExt.setTextLanguageBased(Me, Me)
    End Sub

    Public Sub R_SetSizeItem(poSize As Size) Implements R_IRadItem.R_SetSizeItem
        ' Only the maximum size is capped; the item can still lay out smaller.
        Layout.MaxSize = poSize
    End Sub

#End Region

End Class
