' A Telerik group box that attaches to one of two conductor objects, a plain conductor or a
' conductor grid, and registers itself with that conductor through the R_Enable flag setters. The
' two source properties exclude each other, so whichever is assigned first blocks the other. Each
' enable flag must be set after a source is assigned; otherwise a message box appears and the flag
' keeps its old value. Later the conductor grid drives the box through NotifyStatus, switching
' Enabled on or off for each status string, while the Initialized handler localizes the caption at
' run time.
Option Compare Text

Imports Telerik.WinControls
Imports Telerik.WinControls.UI

<ToolboxBitmap(GetType(RadGroupBox))>
Partial Public Class R_RadGroupBox
    Inherits RadGroupBox
    Implements R_IResourceLanguage
    Implements R_IFontType
    Implements R_IEnableGroup

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chaining to the parameterless constructor sets the font type and runs
        ' InitializeComponent before the control joins the designer container.
        Me.New()

        'Required for Windows.Forms Class Composition Designer support
        If Not (container Is Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()

        MyBase.New()

        ' The field already defaults to GroupBox; going through the property makes
        ' R_RadControlExt.setFont apply that font before the designer components are built.
        Me.R_FontType = R_FontTypeEnumeration.eFontType.GroupBox

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' When both sources are non-null, the enable setters prefer _Conductor. These fields are
    ''' public and can be assigned directly, outside the exclusivity checks in the two properties
    ''' below.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorSource() As R_Conductor
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            ' When a grid source exists, assigning Nothing here is silently ignored and _Conductor
            ' stays as it was; only a non-null value raises the warning.
            If _ConductorGrid IsNot Nothing Then
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            Else
                _Conductor = value
            End If

        End Set


    End Property

    <System.ComponentModel.Category("Sollania Conductor Source")> _
    Public Property R_ConductorGridSource() As R_ConductorGrid
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal value As R_ConductorGrid)
            ' This mirrors R_ConductorSource: when a conductor already exists, a non-null grid is
            ' refused with a warning, and Nothing is ignored without a message.
            If _Conductor IsNot Nothing Then
                If value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                End If
            Else
                _ConductorGrid = value
            End If

        End Set

    End Property

#Region "Sollania Property"

#Region "Sollania FrontEnd Library"

    Dim _ADD As Boolean = False
    <System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.DefaultValue(False)> _
    Public Property R_EnableADD() As Boolean
        Get
            Return _ADD
        End Get
        Set(ByVal value As Boolean)
            ' Declared as Object, so CollectADD is resolved late-bound at run time against
            ' whichever conductor type is stored.
            Dim conductor As Object = Nothing
            If Me._Conductor IsNot Nothing OrElse Me._ConductorGrid IsNot Nothing Then
                If Me._Conductor IsNot Nothing Then
                    conductor = Me._Conductor
                Else
                    conductor = Me._ConductorGrid
                End If
                If conductor IsNot Nothing Then
                    ' Any value, True or False, is refused while OTHER is True. For example, with
                    ' OTHER True, setting ADD to False also shows the warning and leaves _ADD
                    ' unchanged.
                    If Not Me.R_EnableOTHER Then
                        Me._ADD = value
                        ' Setting the flag to False only clears it; the conductor is not called,
                        ' so an earlier CollectADD registration is not undone here.
                        If Me._ADD = True Then
                            conductor.CollectADD(Me)
                        End If
                    Else
                        ' set enable add diisi True
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                ' With no source assigned the flag is not stored at all, so a source must be
                ' assigned before any enable flag.
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    Dim _EDIT As Boolean = False
    <System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.DefaultValue(False)> _
    Public Property R_EnableEDIT() As Boolean
        Get
            Return _EDIT
        End Get
        Set(ByVal value As Boolean)
            Dim conductor As Object = Nothing
            If Me._Conductor IsNot Nothing OrElse Me._ConductorGrid IsNot Nothing Then
                If Me._Conductor IsNot Nothing Then
                    conductor = Me._Conductor
                Else
                    conductor = Me._ConductorGrid
                End If
                If conductor IsNot Nothing Then
                    ' EDIT follows the same rule as ADD: it is blocked while OTHER is True, and
                    ' only a True value registers the box through CollectEDIT.
                    If Not Me.R_EnableOTHER Then
                        Me._EDIT = value
                        If Me._EDIT = True Then
                            conductor.CollectEDIT(Me)
                        End If
                    Else
                        ' set enable edit diisi True
                        MsgBox("You cannot set EnableEDIT Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    Dim _OTHER As Boolean = False
    <System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.DefaultValue(False)> _
    Public Property R_EnableOTHER() As Boolean
        Get
            Return _OTHER
        End Get
        Set(ByVal value As Boolean)
            Dim conductor As Object = Nothing
            If Me._Conductor IsNot Nothing OrElse Me._ConductorGrid IsNot Nothing Then
                If Me._Conductor IsNot Nothing Then
                    conductor = Me._Conductor
                Else
                    conductor = Me._ConductorGrid
                End If
                If conductor IsNot Nothing Then
                    'jika enableAdd atau enableEdit masih kosong 
                    'dan kita akan mengisi enableOTHER maka kita set _OTHER True
                    If Not Me.R_EnableADD And Not Me.R_EnableEDIT Then
                        Me._OTHER = value
                        If Me._OTHER = True Then
                            conductor.CollectOTHER(Me)
                        End If
                    Else
                        ' set enable other diisi True
                        MsgBox("You cannot set EnableOTHER Value as [TRUE] if you already set EnableADD or EnableEDIT", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If

            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If

        End Set
    End Property

    Dim _HASDATA As Boolean = False

    <System.ComponentModel.Category("Sollania FrontEnd Library"), System.ComponentModel.DefaultValue(False)> _
    Public Property R_EnableHASDATA() As Boolean
        Get
            Return _HASDATA
        End Get
        Set(ByVal value As Boolean)
            Dim conductor As Object = Nothing
            If Me._Conductor IsNot Nothing OrElse Me._ConductorGrid IsNot Nothing Then
                If Me._Conductor IsNot Nothing Then
                    conductor = Me._Conductor
                Else
                    conductor = Me._ConductorGrid
                End If
                If conductor IsNot Nothing Then
                    ' HASDATA is not mutually exclusive with the other flags; it only needs a
                    ' conductor, and only True triggers CollectHASDATA.
                    Me._HASDATA = value
                    If Me._HASDATA = True Then
                        conductor.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    Public Overrides Property ThemeClassName() As String
        Get
            ' Reporting the base RadGroupBox class name makes the theme apply RadGroupBox styling
            ' to this subclass. The setter discards every assigned value.
            Return GetType(RadGroupBox).FullName
        End Get
        Set(ByVal value As String)

        End Set
    End Property

#End Region

#Region "Sollania Resource Language"
    Dim _ResourceId As String
    <ComponentModel.Category("Sollania Resource Language")>
    <ComponentModel.Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId() As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(ByVal value As String)
            _ResourceId = value
        End Set
    End Property
#End Region

#Region "Sollania Font"
    Dim _FontType As R_FontTypeEnumeration.eFontType = R_FontTypeEnumeration.eFontType.GroupBox
    <ComponentModel.Category("Sollania FrontEnd Library")>
    <ComponentModel.DefaultValue(3)>
    <ComponentModel.Description("Font type that will be used in current control.")>
    Public Property R_FontType() As R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return Me._FontType
        End Get
        Set(ByVal value As R_FontTypeEnumeration.eFontType)
            Me._FontType = value
            ' Every assignment reapplies the font immediately, including the one made in the
            ' constructor.
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property

    Private Sub R_RadGroupBox_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' In the designer the raw Text is kept, so the resource lookup and border change run only
        ' at run time.
        If Me.DesignMode = False Then
            ' When the caption is empty, both the language lookup and the outer/inner border style
            ' are skipped.
            If String.IsNullOrEmpty(Me.Text) = False Then
                R_RadControlExt.setTextLanguageBased(Me, Me)
                Me.GroupBoxElement.Content.Border.BoxStyle = BorderBoxStyle.OuterInnerBorders
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Interface Enable Group"

    Public Sub NotifyStatus(pcStatus As String) Implements R_IEnableGroup.NotifyStatus
        ' lbCRUD is always True, so the init, normal and cancel branches depend only on the grid's
        ' glHasData value.
        Dim lbCRUD As Boolean = True
        ' Only a grid source drives the enabled state; with a plain conductor, or no source at
        ' all, every status is ignored.
        If _ConductorGrid IsNot Nothing Then
            ' The status is lowercased and compared as text. For example, "ADD" becomes "add" and
            ' disables the box, while "Save" enables it whatever the data state. Any status not
            ' listed leaves Enabled unchanged.
            Select Case LCase(pcStatus)
                Case "init"
                    Me.Enabled = lbCRUD And _ConductorGrid.glHasData
                Case "add"
                    Me.Enabled = False
                Case "edit"
                    Me.Enabled = False
                Case "normal"
                    Me.Enabled = lbCRUD And _ConductorGrid.glHasData
                Case "save"
                    Me.Enabled = True
                Case "cancel"
                    Me.Enabled = lbCRUD And _ConductorGrid.glHasData
                Case "remove"
                    Me.Enabled = True
            End Select
        End If
    End Sub

#End Region

End Class
