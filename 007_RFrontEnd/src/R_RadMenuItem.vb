' A menu item that, like the header item, has language text, a font and an owning form, and that
' is also tied to a conductor that enables it. It binds to either an R_Conductor or an
' R_ConductorGrid, never both through its setters. Setting an enable flag to True registers the
' item with that conductor through a late-bound Collect call. ADD and EDIT exclude OTHER and the
' reverse, while HASDATA combines with any of them. A conductor source must be assigned before any
' flag, otherwise the flag is refused with a message box.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives

Public Class R_RadMenuItem
    Inherits RadMenuItem
    Implements R_IFontType, R_IResourceLanguage, R_IEnableConductor, R_IRadItem

#Region "Variable"

    Private _ResourceId As String
    Private _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.Reguler
    ''' <summary>
    ''' These fields are public, so code can set them directly and bypass the mutual-exclusion
    ''' checks in the source properties.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' All flags start False and change only through their setters while a conductor is bound.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    Private _FormParent As R_FormBase = Nothing

#End Region

#Region "Property"

    <Category("Sollania Resource Language")>
    <Description("Resource Id that will be used to get the related language in resource file.")>
    <Browsable(True)>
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
    <Browsable(True)>
    Public Property R_FontType() As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)

            _FontType = value
            Call R_RadItemExt.setFont(Me, Me)
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' A plain conductor is accepted only while no grid conductor is set; in that state,
            ' assigning Nothing is ignored silently, and any other value shows a warning and is
            ' also ignored.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value Is Nothing Then
                Else
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            ' Mirror of R_ConductorSource: a grid conductor is accepted only while no plain
            ' conductor is set.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value Is Nothing Then
                Else
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            Dim loTemp As Object = Nothing

            ' Needs a bound conductor; for example, setting R_EnableADD on an item with neither
            ' source shows "Conductor Cannot Empty" and leaves the flag False, so sources must be
            ' set first.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    ' The plain conductor wins when both fields are set, which can happen only
                    ' through the public fields.
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If

                If loTemp IsNot Nothing Then
                    ' The check ignores the new value, so while OTHER is True even assigning False
                    ' is refused with the warning.
                    If Not R_EnableOTHER() Then
                        _ADD = value
                        If _ADD = True Then
                            ' loTemp is an Object, so CollectADD is late-bound and must exist on
                            ' whichever conductor type is bound; it is called on every True
                            ' assignment, and nothing is called for False.
                            loTemp.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)

            Dim loTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If

                If loTemp IsNot Nothing Then
                    If Not R_EnableOTHER() Then
                        _EDIT = value
                        If _EDIT = True Then
                            ' Same registration as ADD, through CollectEDIT; a False assignment
                            ' clears the flag without any call to the conductor.
                            loTemp.CollectEDIT(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)

            Dim loTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If

                If loTemp IsNot Nothing Then
                    ' OTHER is accepted only while both ADD and EDIT are False; for example, ADD
                    ' False and EDIT True refuse it whatever the new value is.
                    If Not R_EnableADD() And Not R_EnableEDIT() Then
                        _OTHER = value
                        If _OTHER = True Then
                            ' Late-bound CollectOTHER, called on each True assignment.
                            loTemp.CollectOTHER(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <DefaultValue(False)>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)

            Dim loTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loTemp = _Conductor
                Else
                    loTemp = _ConductorGrid
                End If

                ' Unlike the other flags, HASDATA has no exclusion rule and can be combined with
                ' ADD, EDIT or OTHER.
                If loTemp IsNot Nothing Then
                    _HASDATA = value
                    If _HASDATA = True Then
                        loTemp.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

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

        ' Stops the first BorderPrimitive child from painting when not in design mode, as the
        ' header item does.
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

    ''' <summary>
    ''' Friend entry point; the private R_IRadItem implementation below forwards here, so calls
    ''' through the interface and from inside the assembly set the same field.
    ''' </summary>
    Friend Sub R_SetFormParent(poFormParent As R_FormBase)
        _FormParent = poFormParent
    End Sub

    Private Sub R_IRadItem_R_SetFormParent(poFormParent As R_FormBase) Implements R_FrontEnd.R_IRadItem.R_SetFormParent
        Call R_SetFormParent(poFormParent)
    End Sub
    ''' <summary>
    ''' Set Language
    ''' </summary>
    Public Sub R_SetResourcesId() Implements R_IRadItem.R_SetResourcesId
        ' Applies the text for R_ResourceId; the caption does not change until this is called.
        Call R_RadItemExt.setTextLanguageBased(Me, Me)
    End Sub

    Public Sub R_SetSizeItem(poSize As Size) Implements R_IRadItem.R_SetSizeItem
        ' Caps only the maximum layout size.
        Layout.MaxSize = poSize
    End Sub

#End Region

End Class
