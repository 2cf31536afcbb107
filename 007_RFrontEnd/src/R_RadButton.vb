' Extends the Telerik RadButton so that a form's conductor can drive it by mode; the conductor is
' an R_Conductor or an R_ConductorGrid, never both. The designer-set flags ADD, EDIT, OTHER and
' HASDATA register the button with that conductor through late-bound Collect calls as each flag is
' set, and R_IsAccess registers it for access handling. The Initialized handler then adds the
' button to the conductor's inquiry list and records its starting enabled state. Enabled is
' shadowed so that enabling follows the hosting form's inquiry mode, while ForeColor and BackColor
' go to the inner button element. The conductor source must be assigned before any flag, since
' every flag setter refuses changes while both sources are empty.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
<ToolboxBitmap(GetType(RadButton))>
Public Class R_RadButton
    Inherits RadButton
    Implements R_IResourceLanguage
    Implements R_IFontType
    Implements R_IEnableConductor

#Region "R_Conductor"

    '------------ Part R_Conductor ---------------
    Private _Conductor As R_Conductor

    ''' <summary>
    ''' _Conductor and _ConductorGrid are kept mutually exclusive by the two source setters, and
    ''' every setter below picks _Conductor first when choosing which one to call.
    ''' </summary>
    Private _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' These are the mode flags reported to the conductor. ADD and EDIT cannot be on together with
    ''' OTHER, while HASDATA combines with any of them.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' While a grid source is set, a non-null value is refused with a warning, and
            ' assigning Nothing is ignored without any message, so the field stays as it was.
            If _ConductorGrid Is Nothing Then
                _Conductor = value
            Else
                If Not (value Is Nothing) Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(value As R_ConductorGrid)
            ' This mirrors the rule above: a conductor source blocks this setter, and Nothing is
            ' accepted only while no conductor source exists.
            If _Conductor Is Nothing Then
                _ConductorGrid = value
            Else
                If Not (value Is Nothing) Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            End If
        End Set
    End Property

    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    Public Property R_EnableADD As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            ' Declaring this as Object makes the CollectADD and CollectButton calls late-bound, so
            ' they are resolved at run time against whichever conductor type was picked.
            Dim lcls_Temp As Object = Nothing

            ' With no conductor, the new value is dropped and only a warning shows, so designer
            ' code must assign the source before this flag.
            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' While OTHER is on, the assignment is refused even for False. When it is
                    ' accepted, only True triggers registration, and False just clears the flag
                    ' without notifying the conductor.
                    If Not R_EnableOTHER Then
                        _ADD = value

                        If _ADD = True Then
                            lcls_Temp.CollectADD(Me)
                            lcls_Temp.CollectButton(Me)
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
    Public Property R_EnableEDIT As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' This follows the same rules as R_EnableADD but registers through CollectEDIT
                    ' instead of CollectADD.
                    If Not R_EnableOTHER Then
                        _EDIT = value

                        If _EDIT = True Then
                            lcls_Temp.CollectEDIT(Me)
                            lcls_Temp.CollectButton(Me)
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
    Public Property R_EnableOTHER As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' Because this is blocked while ADD or EDIT is on, ADD/EDIT and OTHER exclude
                    ' each other whichever is set first. For example, ADD=True followed by
                    ' OTHER=True shows the warning and leaves OTHER False.
                    If Not R_EnableADD And Not R_EnableEDIT Then
                        _OTHER = value

                        If _OTHER = True Then
                            lcls_Temp.CollectOTHER(Me)
                            lcls_Temp.CollectButton(Me)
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
    Public Property R_EnableHASDATA As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' HASDATA has no exclusivity check, and True registers through CollectHASDATA
                    ' plus CollectButton.
                    _HASDATA = value

                    If _HASDATA = True Then
                        lcls_Temp.CollectHASDATA(Me)
                        lcls_Temp.CollectButton(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property
    '------------ End R_Conductor ----------------

    <Category("Sollania FrontEnd Library"), DefaultValue(True), Browsable(False), Obsolete("Not used again")> _
    Public Property R_EnableView As Boolean
        Get
            ' This is backed by _VIEW, which starts True and is only stored here. The property is
            ' hidden from the property grid.
            Return _VIEW
        End Get
        Set(value As Boolean)
            _VIEW = value
        End Set
    End Property

#End Region

#Region "Resource"

    ''' <summary>
    ''' The resource id is only stored here, and nothing in this class reads it.
    ''' </summary>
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

#End Region

#Region "FontType"
    Private _FontType As R_FontTypeEnumeration.eFontType
    <Category("Sollania FrontEnd Library"), Description("Font type that will be used in current control."), DefaultValue(R_FontTypeEnumeration.eFontType.Reguler)>
    Public Property R_FontType As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FontTypeEnumeration.eFontType)
            ' The font is reapplied immediately through R_RadControlExt.setFont on every
            ' assignment, including the ones made during designer initialization.
            _FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The getter always reports RadButton's type name, so theme lookup treats this subclass like
    ''' the base control. The setter discards any value assigned to it.
    ''' </summary>
    Public Overrides Property ThemeClassName As String
        Get
            Return GetType(RadButton).FullName
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' This flag marks the button for access handling, and its setter needs a conductor source just
    ''' like the mode flags do.
    ''' </summary>
    Private _IsAccess As Boolean = False
    <Category("Sollania FrontEnd Library"), DefaultValue(False)>
    <Description("Enable Button Access")>
    Public Property R_IsAccess As Boolean
        Get
            Return _IsAccess
        End Get
        Set(value As Boolean)
            Dim lcls_Temp As Object = Nothing

            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then

                    _IsAccess = value

                    ' The button registers for access only if no mode flag is set at this moment,
                    ' so the result depends on assignment order. R_IsAccess=True set before
                    ' R_EnableADD=True registers through both paths, but set after it, it does not
                    ' register for access.
                    If _IsAccess = True And _
                        _ADD = False And _
                        _EDIT = False And _
                        _OTHER = False And _
                        _HASDATA = False Then
                        lcls_Temp.CollectButtonAccess(Me)
                    End If

                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value is only stored. The attribute text ties it to R_IsAccess, but nothing here checks
    ''' that it is filled in.
    ''' </summary>
    Private _DescriptionId As String
    <Category("Sollania FrontEnd Library"), Description("Should be fill if R_IsAccess is True")>
    Public Property R_DescriptionId As String
        Get
            Return _DescriptionId
        End Get
        Set(value As String)
            _DescriptionId = value
        End Set
    End Property

    ''' <summary>
    ''' The Enabled setter reads this flag to decide whether the button may be enabled on an inquiry
    ''' form.
    ''' </summary>
    Private _EnableOnInquiry As Boolean = False
    <Category("Sollania FrontEnd Library"), DefaultValue(False), Description("Set 'true' if this control are enabled on Inquiry Form"), Browsable(True)>
    Public Overridable Property R_EnableOnInquiry() As Boolean
        Get
            Return _EnableOnInquiry
        End Get
        Set(ByVal value As Boolean)
            _EnableOnInquiry = value
        End Set
    End Property

    ''' <summary>
    ''' This is captured once in the Initialized handler, after conductor registration, and nothing
    ''' else in this class updates it.
    ''' </summary>
    Private _OldEnableState As Boolean
    <Browsable(False)>
    Public ReadOnly Property R_OldEnableState As Boolean
        Get
            Return _OldEnableState
        End Get
    End Property

    <Browsable(True), DefaultValue(True)>
    Public Shadows Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            ' Enabling is filtered by the hosting form, while disabling always passes straight
            ' through to the base control.
            If value Then
                Dim lb_EnableOnInquiry As Boolean = R_EnableOnInquiry

                ' When this instance is also an R_Detail or an R_View, that type's own
                ' R_EnableOnInquiry value is used instead of the one declared here.
                If TypeOf Me Is R_Detail Then
                    lb_EnableOnInquiry = CType(Me, R_Detail).R_EnableOnInquiry
                ElseIf TypeOf Me Is R_View Then
                    lb_EnableOnInquiry = CType(Me, R_View).R_EnableOnInquiry
                End If

                ' If the button is not on a form yet, a True assignment is not applied at all, and
                ' the hosting form is cast to R_FormBase. On a normal form the result is True; on
                ' an inquiry form it is True only if lb_EnableOnInquiry is True, otherwise the
                ' button stays disabled.
                If Me.FindForm() IsNot Nothing Then
                    MyBase.Enabled = (value And Not CType(Me.FindForm(), R_FormBase).R_IsInquiryForm) Or _
                        (value And CType(Me.FindForm(), R_FormBase).R_IsInquiryForm And lb_EnableOnInquiry)
                End If
            Else
                MyBase.Enabled = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default matches the DefaultValue attribute string, so the designer leaves it out when
    ''' unchanged. The setter writes to ButtonElement rather than to the control's own ForeColor.
    ''' </summary>
    Private _FontColor As Color = Color.FromArgb(21, 66, 139)
    <Browsable(True), DefaultValue(GetType(Color), "21, 66, 139")>
    Public Shadows Property ForeColor() As Color
        Get
            Return _FontColor
        End Get
        Set(ByVal value As Color)
            _FontColor = value
            Me.ButtonElement.ForeColor = _FontColor
        End Set
    End Property

    ''' <summary>
    ''' _DefaultButtonColor is the reference colour that the BackColor setter compares against to
    ''' choose the fill style.
    ''' </summary>
    Private _DefaultButtonColor As Color = Color.FromArgb(191, 219, 255)
    Private _ButtonColor As Color = Color.FromArgb(191, 219, 255)
    <Browsable(True), DefaultValue(GetType(Color), "191, 219, 255")>
    Public Overloads Property BackColor As Color
        Get
            Return _ButtonColor
        End Get
        Set(value As Color)
            _ButtonColor = value
            Me.ButtonElement.ButtonFillElement.BackColor = _ButtonColor

            ' Any other colour switches the fill to a flat Solid gradient, while assigning exactly
            ' 191,219,255 brings back the Linear gradient.
            If _ButtonColor <> _DefaultButtonColor Then
                Me.ButtonElement.ButtonFillElement.GradientStyle = GradientStyles.Solid
            Else
                Me.ButtonElement.ButtonFillElement.GradientStyle = GradientStyles.Linear
            End If
        End Set
    End Property

    Private _VIEW As Boolean = True
    ''' <summary>
    ''' _Access holds a comma-separated list drawn from A, U, D, P and V, and _HasError records
    ''' whether any R_Access assignment raised a warning.
    ''' </summary>
    Private _Access As String = "A,U,D,P,V"
    Private _HasError As Boolean = False

    <Browsable(True), DefaultValue("A,U,D,P,V")>
    Public Property R_Access As String
        Get
            Return _Access
        End Get
        Set(value As String)
            ' Empty or whitespace input shows a warning, and Nothing is turned into an empty
            ' string so that the Split below has a string to work on.
            If String.IsNullOrWhiteSpace(value) Then
                MsgBox("R_RadButton - Please fill at least 1 Access (A,U,D,P,V)", MsgBoxStyle.Exclamation, "Warning")
                value = If(value, String.Empty)
                _HasError = True
            Else
                Dim lc_Temp() = {"A", "U", "D", "P", "V"}
                ' This check passes if at least one allowed letter appears anywhere in the text.
                ' For example, 'X' warns, but 'A;X' passes here.
                If (String.IsNullOrWhiteSpace(lc_Temp.Where(Function(x) value.Contains(x)).FirstOrDefault)) Then
                    MsgBox("R_RadButton - Please fill value between (A,U,D,P,V)", MsgBoxStyle.Exclamation, "Warning")
                    _HasError = True
                End If
            End If

            ' Any comma-separated piece longer than one character shows a warning. 'A,U,V' passes,
            ' 'AU,V' warns because 'AU' has length 2, and ' A' also warns because the pieces are
            ' not trimmed.
            Dim lc_Split As String() = value.Split(",")
            If Not (String.IsNullOrWhiteSpace(lc_Split.Where(Function(x) x.Length > 1).FirstOrDefault)) Then
                MsgBox("R_RadButton - Please fill access with ',' separator", MsgBoxStyle.Exclamation, "Warning")
                _HasError = True
            End If

            ' The value is stored even after a warning, with only the outer whitespace trimmed, so
            ' ' A,U ' is stored as 'A,U'.
            _Access = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' This is only ever set to True in this class, so it reports whether any R_Access assignment
    ''' so far has shown a warning.
    ''' </summary>
    Friend ReadOnly Property HasError As Boolean
        Get
            Return _HasError
        End Get
    End Property

    Private Sub R_RadButton_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' At run time only, the handler translates non-empty text, adds the button to the
        ' conductor's inquiry list, and then records Enabled. The conductor sources must already
        ' be assigned by this point, or AddToConductor does nothing.
        If Not DesignMode Then
            If Not String.IsNullOrEmpty(Me.Text) Then
                R_RadControlExt.setTextLanguageBased(Me, Me)
            End If

            AddToConductor()
            _OldEnableState = Enabled
        End If
    End Sub

    ''' <summary>
    ''' Telerik calls this factory to build the inner element, so the ButtonElement used by
    ''' ForeColor and BackColor is an R_RadButtonElement.
    ''' </summary>
    Protected Overrides Function CreateButtonElement() As RadButtonElement
        Return New R_RadButtonElement(Me)
    End Function


    Private Sub AddToConductor()
        Dim lcls_TempConductor As Object = Nothing

        If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

            If _Conductor IsNot Nothing Then
                lcls_TempConductor = _Conductor
            Else
                lcls_TempConductor = _ConductorGrid
            End If

            If lcls_TempConductor IsNot Nothing Then
                ' Unlike the flag setters, this uses a typed cast to R_IEnableConductorControl, so
                ' the chosen conductor must implement that interface. Every button that has a
                ' source joins the inquiry list, whatever its flags are.
                CType(lcls_TempConductor, R_IEnableConductorControl).CollectInquiry(Me)
            End If
        End If
    End Sub
End Class
