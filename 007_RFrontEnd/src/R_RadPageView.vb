' Extends the Telerik page view with conductor wiring and a few layout switches. A caller assigns
' at most one of the two conductor sources and then turns on the ADD, EDIT, OTHER or HASDATA
' flags. Each flag set to True registers this control with the held conductor through a late-bound
' Collect call. ADD and EDIT exclude OTHER, and OTHER excludes them; no flag is stored while
' neither source is set. The border, tab and inner-border settings are kept in fields and pushed
' onto the strip view element when the control raises Initialized at run time.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls


<Global.System.Drawing.ToolboxBitmap(GetType(RadPageView))> _
Partial Public Class R_RadPageView

    Inherits RadPageView
    Implements R_IEnableConductor

    ''' <summary>
    ''' Public, so other code can read or assign it directly and bypass the exclusion check that the
    ''' R_ConductorSource setter performs.
    ''' </summary>
    Public _Conductor As R_Conductor = Nothing
    ''' <summary>
    ''' Paired with _Conductor: the property setters keep at most one of the two non-null, and the
    ''' Enable setters use whichever is set, preferring _Conductor when both are.
    ''' </summary>
    Public _ConductorGrid As R_ConductorGrid = Nothing
    ''' <summary>
    ''' The four mode flags start False and change only through their property setters, and only
    ''' once a conductor source is present.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False
    ''' <summary>
    ''' Re-applied to the view element by the Initialized handler, so a value set before
    ''' initialization still takes effect at run time.
    ''' </summary>
    Private _BorderStyle As R_eBorderStyle = R_eBorderStyle.None
    ''' <summary>
    ''' Read once, in the Initialized handler.
    ''' </summary>
    Private _ShowTab As Boolean = True
    Private _InnerBorderStyle As R_eBorderStyle = R_eBorderStyle.Solid

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' The value is stored only while no grid source is held. Otherwise it is dropped, and
            ' a warning shows if a non-null value was given.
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
            ' Same rule as R_ConductorSource, reversed: a grid source is accepted only while no
            ' plain conductor is held. To switch kinds, set the other source to Nothing first.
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
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            ' Typed Object so one variable can hold either conductor kind. CollectADD below is
            ' therefore resolved at run time and raises an error then if the held object has no
            ' such member.
            Dim loConductor As Object = Nothing

            ' Order rule: a conductor source must be assigned before this flag. Otherwise the
            ' value is not stored and only a warning shows; setting R_EnableADD = True on a fresh
            ' control leaves it False.
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    loConductor = _Conductor

                Else
                    loConductor = _ConductorGrid
                End If

                If loConductor IsNot Nothing Then
                    ' Every assignment is refused while OTHER is on, False included. With OTHER
                    ' True, setting ADD to False leaves _ADD unchanged and still shows the
                    ' warning.
                    If R_EnableOTHER = False Then

                        _ADD = value

                        ' Only True reaches the conductor. Setting False clears the flag but makes
                        ' no call to undo an earlier CollectADD, and setting True twice calls
                        ' CollectADD twice.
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
   <System.ComponentModel.Category("Sollania FrontEnd Library")> _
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
                    ' Same guard as ADD: EDIT cannot change while OTHER is set.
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
   <System.ComponentModel.Category("Sollania FrontEnd Library")> _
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
                    ' OTHER is the alternative to both ADD and EDIT, so both must be off. With ADD
                    ' True, even assigning OTHER = False is refused.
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
   <System.ComponentModel.Category("Sollania FrontEnd Library")> _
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
                    ' HASDATA has no exclusion rule and combines freely with the other three
                    ' flags; only the conductor check applies.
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

    ''' <summary>
    ''' Reports the stock RadPageView type name so that theme styling defined for the base control
    ''' also applies to this subclass. The empty setter ignores any assigned name.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(RadPageView).FullName
        End Get
        Set(value As String)
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set border on R_RadPageView, None to set R_RadPageView without border")> _
    <System.ComponentModel.DefaultValue(R_eBorderStyle.None)> _
    Public Property R_BorderStyle() As R_eBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(value As R_eBorderStyle)
            _BorderStyle = value

            ' Any style other than None gives a width of 1. Only the width is changed here, not
            ' the look of the line.
            If _BorderStyle = R_eBorderStyle.None Then
                ViewElement.BorderWidth = 0
            Else
                ViewElement.BorderWidth = 1
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set true if want to show tab.")> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property R_ShowTab() As Boolean
        Get
            Return _ShowTab
        End Get
        Set(ByVal value As Boolean)
            _ShowTab = value
        End Set
    End Property


    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Sollania FrontEnd Library")> _
    <System.ComponentModel.Description("Set border on R_RadPageView, None to set R_RadPageView without border")> _
    <System.ComponentModel.DefaultValue(R_eBorderStyle.Solid)> _
    Public Property R_InnerBorderStyle() As R_eBorderStyle
        Get
            Return _InnerBorderStyle
        End Get
        Set(value As R_eBorderStyle)
            _InnerBorderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' The first two strip settings are applied even in the designer. Everything after the
    ''' DesignMode check runs only at run time, between SuspendLayout and ResumeLayout, so the
    ''' changes lay out once.
    ''' </summary>
    Private Sub R_RadPageView_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        ' DirectCast requires the view element to be a strip element and throws for any other view
        ' mode. The later TryCast is written to tolerate other modes.
        DirectCast(ViewElement, RadPageViewStripElement).ShowItemCloseButton = False
        DirectCast(ViewElement, RadPageViewStripElement).StripButtons = StripViewButtons.Scroll

        If DesignMode Then
            Return
        End If

        SuspendLayout()

        ' Assigning the field to its own property runs the setter again, so the view element's
        ' border width matches the stored style at run time.
        R_BorderStyle = _BorderStyle

        Dim loStrip As RadPageViewStripElement = TryCast(ViewElement, RadPageViewStripElement)
        If loStrip IsNot Nothing Then
            ' Tabs are only ever hidden here: False collapses the item container, and True leaves
            ' its current visibility alone. Changing R_ShowTab after initialization has no effect
            ' because it is read only here.
            If Not _ShowTab Then
                loStrip.ItemContainer.Visibility = Telerik.WinControls.ElementVisibility.Collapsed
            End If

            ' Searches only the strip's direct children. FirstOrDefault yields Nothing when no
            ' content area is present, and the TypeOf test below is False for Nothing, so the
            ' border step is then skipped.
            Dim loContentArea = (From x In loStrip.Children Where TypeOf x Is RadPageViewContentAreaElement Select x).FirstOrDefault

            If TypeOf loContentArea Is RadPageViewContentAreaElement Then
                ' The stored inner style is assigned straight to DrawBorder. It is read only at
                ' this point, so later changes to R_InnerBorderStyle do not reach the element.
                DirectCast(loContentArea, RadPageViewContentAreaElement).DrawBorder = _InnerBorderStyle
            End If
        End If

        ' Passing True performs the layout immediately over everything changed while layout was
        ' suspended.
        ResumeLayout(True)
    End Sub

    Private Sub R_RadPageView_SelectedPageChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SelectedPageChanged

    End Sub

End Class
