' Extends the drop-down list so it registers with a conductor, takes its font from a shared
' font-type setting and limits typed input to list items by default. The conductor source
' properties and the R_Enable flags follow the same rules: one conductor kind at a time, ADD and
' EDIT exclusive with OTHER, and registration only when a flag turns True. Several base properties
' are shadowed to give the designer different defaults while writing through to the base control.
' The constructor pushes the cached defaults into the inner elements, so the control starts with
' suggest-append completion, list-only style and list-limited typing.
Imports System.ComponentModel
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports R_CommonFrontBackAPI

<ToolboxBitmap(GetType(RadDropDownList))>
Public Class R_RadDropDownList
    Inherits RadDropDownList
    Implements R_IFontType
    Implements R_IEnableConductor

    ''' <summary>
    ''' Only one of _Conductor and _ConductorGrid is meant to be set; each property setter refuses a
    ''' non-null value while the other one is present.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False

    Private _HASDATA As Boolean = False
    Private _FontType As R_FontTypeEnumeration.eFontType

    ''' <summary>
    ''' Cached defaults that the shadowing properties return; the constructor writes them to the
    ''' base control.
    ''' </summary>
    Private goAutoComplete As System.Windows.Forms.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
    Private goDropDownStyle As RadDropDownStyle = RadDropDownStyle.DropDownList
    ''' <summary>
    ''' Mirrors AutoCompleteAppend.LimitToList, which the constructor and R_LimitToList keep in
    ''' step.
    ''' </summary>
    Private _Limit As Boolean = True
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' Setting Nothing while a grid conductor exists is silently ignored; only a non-null
            ' value warns.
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
        Set(value As R_ConductorGrid)
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            ' Without a conductor of either kind the flag is left unchanged, so the conductor
            ' source must be set first.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    ' While OTHER is true every assignment is refused, including False.
                    If R_EnableOTHER = False Then
                        _ADD = value
                        If _ADD Then
                            ' The conductor is called late-bound through Object; it is only
                            ' notified when the flag turns True, never when it is cleared.
                            goClass.CollectADD(Me)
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

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    If R_EnableOTHER = False Then
                        _EDIT = value
                        If _EDIT Then
                            goClass.CollectEDIT(Me)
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

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    ' Mirrors the ADD and EDIT checks, so OTHER can only be switched while both
                    ' are false.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = value
                        If _OTHER Then
                            goClass.CollectOTHER(Me)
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

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            Dim goClass As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    goClass = _Conductor
                Else
                    goClass = _ConductorGrid
                End If
                If goClass IsNot Nothing Then
                    ' HASDATA has no exclusivity check against the other flags.
                    _HASDATA = value
                    If _HASDATA Then
                        goClass.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    <Browsable(True), Category("Sollania FrontEnd Library"), DefaultValue(CType(0, R_FontTypeEnumeration.eFontType))>
    Public Property R_FontType() As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)
            ' Stored before the helper call so the helper reads the new font type from this
            ' control.
            _FontType = value
            ' The control is passed twice, once as the control to restyle and once as the object
            ' carrying R_FontType.
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property

    Public Overrides Property ThemeClassName() As String
        Get
            ' Reporting the base type name makes themes style this subclass as a standard
            ' drop-down list; assignments are discarded.
            Return GetType(RadDropDownList).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    <Browsable(True), DefaultValue(System.Windows.Forms.AutoCompleteMode.SuggestAppend)>
    Public Overloads Property AutoCompleteMode() As System.Windows.Forms.AutoCompleteMode
        Get
            ' Returns the cached value, which the setter keeps equal to the base value by writing
            ' both.
            Return goAutoComplete
        End Get
        Set(value As System.Windows.Forms.AutoCompleteMode)
            goAutoComplete = value
            MyBase.AutoCompleteMode = value
        End Set
    End Property

    <Browsable(True), DefaultValue(Telerik.WinControls.RadDropDownStyle.DropDownList)>
    Public Overloads Property DropDownStyle() As RadDropDownStyle
        Get
            Return goDropDownStyle
        End Get
        Set(value As RadDropDownStyle)
            goDropDownStyle = value
            MyBase.DropDownStyle = value
        End Set
    End Property

    <Browsable(True),
        DefaultValue(True),
        Description("Set True if limit the input from the list")>
    Public Property R_LimitToList() As Boolean
        Get
            Return _Limit
        End Get
        Set(value As Boolean)
            _Limit = value
            ' Applied at once to the auto-complete element, so typed text is limited to list items
            ' while this is True.
            Me.DropDownListElement.AutoCompleteAppend.LimitToList = _Limit
        End Set
    End Property

    Public Overloads Property TabStop() As Boolean
        Get
            ' Tab stop is read from and written to the inner text box control rather than the
            ' outer control, which is what decides whether Tab lands in the editable text.
            Return CType(DropDownListElement.TextBox, RadTextBoxElement).TextBoxItem.TextBoxControl.TabStop
        End Get
        Set(ByVal value As Boolean)
            CType(DropDownListElement.TextBox, RadTextBoxElement).TextBoxItem.TextBoxControl.TabStop = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Assigns through the shadowing properties so the cached values and the base control agree
        ' from the start.
        AutoCompleteMode = goAutoComplete
        DropDownStyle = goDropDownStyle

        ' The default True is applied here because the R_LimitToList setter never runs unless the
        ' designer changes the value.
        Me.DropDownListElement.AutoCompleteAppend.LimitToList = _Limit
        ' The inner text box starts as a tab stop regardless of the outer control's TabStop.
        CType(Me.DropDownListElement.TextBox, RadTextBoxElement).TextBoxItem.TextBoxControl.TabStop = True
        ' Uses the default grey disabled look instead of the theme's disabled styling.
        MyBase.RootElement.UseDefaultDisabledPaint = True
    End Sub
End Class
