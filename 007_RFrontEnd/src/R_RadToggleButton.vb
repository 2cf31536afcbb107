' Extends the Telerik toggle button with the same conductor wiring as the page and tree views,
' plus a resource id and a font type. A single conductor source, plain or grid, must be set before
' any of the ADD, EDIT, OTHER or HASDATA flags can be stored. Each flag set to True is then
' reported to that conductor through a late-bound Collect call, and ADD and EDIT cannot coexist
' with OTHER. Changing the font type stores it and then hands the control to
' R_RadControlExt.setFont.
Imports Telerik.WinControls.UI

<System.Drawing.ToolboxBitmap(GetType(RadToggleButton))> _
Partial Public Class R_RadToggleButton
    Inherits RadToggleButton

    Implements R_IEnableConductor, R_IResourceLanguage, R_IFontType

    ''' <summary>
    ''' A public field, writable outside the property, where the exclusion with _ConductorGrid is
    ''' not checked.
    ''' </summary>
    Public _Conductor As R_Conductor = Nothing
    Public _ConductorGrid As R_ConductorGrid = Nothing
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until R_ResourceId is assigned.
    ''' </summary>
    Private _ResourceId As String
    ''' <summary>
    ''' Starts at the enum's zero value through field initialization, not through the setter, so
    ''' setFont is not called for the initial value.
    ''' </summary>
    Private _FontType As R_FontTypeEnumeration.eFontType

#Region "Properties"

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' The value is stored only while no grid source is held. Otherwise it is dropped, and
            ' a warning shows if the new value is not empty.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' A grid source is accepted only while no plain conductor is held; a non-null value is
            ' otherwise dropped with a warning.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            ' Late-bound holder for whichever conductor is set. _Conductor wins when both fields
            ' are non-null, which only direct writes to the public fields can bring about.
            Dim loConductor As Object = Nothing

            ' Without a conductor the assignment is dropped and a warning box shows. Assign
            ' R_ConductorSource or R_ConductorGridSource first.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then

                    ' The OTHER check blocks every value, so with OTHER True even R_EnableADD =
                    ' False is rejected.
                    If R_EnableOTHER = False Then
                        _ADD = value

                        ' Only True triggers CollectADD. Assigning True again calls it again each
                        ' time, and assigning False makes no call at all.
                        If _ADD = True Then
                            loConductor.CollectADD(Me)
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

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    ' EDIT follows the same exclusion as ADD: it can change only while OTHER is
                    ' off.
                    If R_EnableOTHER = False Then

                        _EDIT = value

                        If _EDIT = True Then
                            loConductor.CollectEDIT(Me)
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

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    ' Uses And, so both getters are read. Either flag being True rejects the new
                    ' value, even False.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value

                        If _OTHER = True Then
                            loConductor.CollectOTHER(Me)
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

    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Category("Sollania_Enable")> _
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal value As Boolean)
            Dim loConductor As Object = Nothing

            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    ' HASDATA ignores the other flags; only the presence of a conductor decides
                    ' whether it is stored.
                    _HASDATA = value

                    If _HASDATA = True Then
                        loConductor.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Sollania Resource Language")> _
    <System.ComponentModel.Description("Resource Id that will be used to get the related language in resource file.")> _
    Public Property R_ResourceId() As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(value As String)
            ' The id is only stored; no resource lookup happens in this class.
            _ResourceId = value
        End Set
    End Property

    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Font type that will be used in current control.")> _
    <System.ComponentModel.DefaultValue(R_FontTypeEnumeration.eFontType.Reguler)> _
    Public Property R_FontType() As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)
            ' The field is updated before the helper is called, so the new type is already in
            ' place when R_RadControlExt.setFont receives this control. Me is passed as both
            ' arguments.
            _FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property
    Public Overrides Property ThemeClassName() As String
        Get
            ' Returns the base RadToggleButton type name so that themes defined for the stock
            ' button style this subclass. Assigned names are ignored.
            Return GetType(RadToggleButton).FullName
        End Get
        Set(value As String)
        End Set
    End Property

#End Region

End Class
