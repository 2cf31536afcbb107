' Extends the Telerik drop-down button with language resources, a selectable font type, access
' settings and the same conductor link as the other input controls. At run time the Initialized
' handler applies the language text and font to the button. It also hands each menu item that
' implements R_IRadItem its parent form and resource ids, gives R_RadMenuButtonItem items a
' reference back to this button, and narrows the popup layout. Each time the menu opens,
' R_IRadItem items are resized to the popup width. The conductor rules are fixed: there is at most
' one conductor source, it must be set before any flag, and OTHER excludes ADD and EDIT.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SqlClient
Imports R_Common
Imports System.IO

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadDropDownButton))>
Public Class R_RadDropDownButton
    Inherits Telerik.WinControls.UI.RadDropDownButton
    Implements R_IResourceLanguage
    Implements R_IFontType
    Implements R_IEnableConductor

    ''' <summary>
    ''' Public backing fields for the two conductor sources. The properties below keep at most one
    ''' of them set, but direct writes to these fields do not pass through that check.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' ADD and EDIT can coexist, OTHER excludes both, and HASDATA stands alone.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    Private _ResourceId As String
    ''' <summary>
    ''' Defaults to the regular font type, matching the DefaultValue attribute on R_FontType so the
    ''' designer does not serialize the default.
    ''' </summary>
    Private _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.Reguler
    Private _IsAccess As Boolean = False
    Private _DescriptionId As String
    Private _EnableOnInquiry As Boolean = False

    <Category("Sollania Resource Language")>
    <Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId() As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(ByVal value As String)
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
        Set(ByVal value As R_FontTypeEnumeration.eFontType)
            ' The field is updated before setFont is called with this control, so the new font
            ' type is in place when the font is reapplied.
            _FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property


    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' When the grid source is set, a non-Nothing value is refused with a warning and
            ' Nothing is silently ignored. To switch sources, clear the one that is actually set
            ' first.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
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
        Set(ByVal value As R_ConductorGrid)
            ' Mirror rule: while a conductor source is set, this property cannot change.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If

            End If
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return CBool(_ADD)
        End Get
        Set(ByVal value As Boolean)
            ' Typing this as Object makes CollectADD a late-bound call, resolved at run time on
            ' whichever conductor is set.
            Dim LconductorTemp As Object = Nothing

            ' Without a conductor the value is dropped with a warning, so designer code must
            ' assign a source before this flag.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then
                    If R_EnableOTHER = False Then
                        ' Only a True value registers with the conductor; False just clears the
                        ' flag. Example: with OTHER False, setting True stores it and calls
                        ' CollectADD(Me).
                        _ADD = value
                        If _ADD Then
                            LconductorTemp.CollectADD(Me)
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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return CBool(_EDIT)
        End Get
        Set(ByVal value As Boolean)
            Dim LconductorTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then
                    ' EDIT follows the ADD rule: it is stored only while OTHER is False.
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT Then
                            LconductorTemp.CollectEDIT(Me)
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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return CBool(_OTHER)
        End Get
        Set(ByVal value As Boolean)
            Dim LconductorTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then
                    ' Reads both getters. If either ADD or EDIT is True, OTHER keeps its old value
                    ' and a warning is shown.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER Then
                            LconductorTemp.CollectOTHER(Me)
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

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return CBool(_HASDATA)
        End Get
        Set(ByVal value As Boolean)

            Dim LconductorTemp As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LconductorTemp = _Conductor
                Else
                    LconductorTemp = _ConductorGrid
                End If

                If LconductorTemp IsNot Nothing Then

                    ' HASDATA needs a conductor but checks no other flag.
                    _HASDATA = value
                    If _HASDATA Then
                        LconductorTemp.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property


    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Returns the base Telerik type name so themes written for RadDropDownButton apply to this
    ''' subclass; assigned values are ignored.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(Telerik.WinControls.UI.RadDropDownButton).FullName
        End Get
        Set(ByVal value As String)
        End Set
    End Property


    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    <Description("Enable Button Access")>
    Public Property R_IsAccess As Boolean
        Get
            Return _IsAccess
        End Get
        Set(ByVal value As Boolean)
            ' The value is stored even when the warning is shown. Setting R_DescriptionId first
            ' avoids the warning.
            _IsAccess = value
            If _IsAccess And String.IsNullOrWhiteSpace(_DescriptionId) Then
                MsgBox("Property R_IsAccess is True, please fill R_DescriptionId property", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library")>
    <Description("Should be fill if R_IsAccess is True")>
    Public Property R_DescriptionId As String
        Get
            Return _DescriptionId
        End Get
        Set(ByVal value As String)
            _DescriptionId = value
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Description("Set 'true' if this control are enabled on Inquiry Form")>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableOnInquiry As Boolean
        Get
            Return _EnableOnInquiry
        End Get
        Set(value As Boolean)
            _EnableOnInquiry = value
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Description("Set 'true' if this control are text wrap")>
    <Category("Sollania FrontEnd Library")>
    Public Property R_TextWrap As Boolean
        Get
            ' Reaches the action button by its position in the element tree, as the second child
            ' of the second child of DropDownButtonElement. If the tree is laid out differently,
            ' the index or the cast throws.
            Return CType(DropDownButtonElement.Children(1).Children(1), Telerik.WinControls.UI.ActionButtonElement).TextWrap
        End Get
        Set(value As Boolean)
            CType(DropDownButtonElement.Children(1).Children(1), Telerik.WinControls.UI.ActionButtonElement).TextWrap = value
        End Set
    End Property

    Private Sub R_RadDropDownButton_DropDownOpening(sender As Object, e As EventArgs) Handles Me.DropDownOpening
        For Each item As RadItem In Me.Items
            If TypeOf item Is R_IRadItem Then
                Dim radItemSize = CType(item, R_IRadItem)
                Dim LSize As Size

                ' Each R_IRadItem gets the popup's current width and this button's height. For a
                ' 180-pixel-wide popup on a 30-pixel-high button, that is 180 x 30. The size is
                ' recomputed on every opening, so it follows size changes.
                LSize = New Size(Me.DropDownButtonElement.DropDownMenu.Size.Width, Me.Size.Height)

                radItemSize.R_SetSizeItem(LSize)

                radItemSize = Nothing
            End If
        Next
    End Sub

    Private Sub R_RadDropDownButton_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Skipped in the designer and for a button whose Text is empty. In either case none of the
        ' language, font, item or popup setup below runs.
        If (Me.DesignMode = False) Then
            If String.IsNullOrEmpty(Me.Text) = False Then
                R_RadControlExt.setTextLanguageBased(Me, Me)

                ' Copies the control's font onto the button element so both draw with the same
                ' font.
                Me.DropDownButtonElement.Font = Me.Font

                For Each item As RadItem In Me.Items
                    If TypeOf item Is R_IRadItem Then
                        Dim radItemSize = CType(item, R_IRadItem)

                        ' DirectCast needs the containing form to be an R_FormBase. Any other form
                        ' type throws InvalidCastException, while no form at all passes Nothing.
                        radItemSize.R_SetFormParent(DirectCast(Me.FindForm(), R_FormBase))
                        radItemSize.R_SetResourcesId()
                        radItemSize = Nothing
                    End If

                    If TypeOf item Is R_RadMenuButtonItem Then
                        ' Gives menu button items a reference back to this button.
                        CType(item, R_RadMenuButtonItem)._SetRadDropDownButton(Me)

                    End If
                Next

                Dim LRadMenuVisualStyle As RadDropDownMenuElement = DirectCast(Me.DropDownButtonElement.DropDownMenu.PopupElement, RadDropDownMenuElement)
                ' A zero minimum stops the left column from reserving width in the popup. The
                ' layout panel's maximum size is then capped at the button's size at this moment,
                ' for example 120 x 30 for a 120 x 30 button, and is not updated if the button is
                ' resized later.
                LRadMenuVisualStyle.Layout.LeftColumnMinWidth = 0

                'Add button maxheight size with this component height size
                LRadMenuVisualStyle.LayoutPanel.MaxSize = New Size(Me.Size.Width, Me.Size.Height) 'For set height dropdownbutton menu with dropdownbutton component
            End If
        End If
    End Sub

End Class
