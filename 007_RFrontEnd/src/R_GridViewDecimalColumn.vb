' A Telerik decimal grid column that adds add/edit flags, a resource id and a switch for keeping
' its own decimal places. The thousands separator is exposed to the designer as
' R_ThousandsSeparator and passed through to the base. Initialize rewrites FormatString as an "N"
' format, taking the digit count from the culture in R_GlobalVar.CultureFormat or from
' DecimalPlaces. That rewrite happens only at run time, when a master template is present and not
' in design mode.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls.UI

Public Class R_GridViewDecimalColumn
    Inherits GridViewDecimalColumn
    Implements R_IResourceLanguage, R_IEnableGridViewColumn

    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _ResourceId As String
    Private _OverrideDecimalPlaces As Boolean = False

    ''' <summary>
    ''' Hidden from the property grid so the designer shows R_ThousandsSeparator instead. Both read
    ''' and write the same base value.
    ''' </summary>
    <Browsable(False)>
    Public Overloads Property ThousandsSeparator As Boolean
        Get
            Return MyBase.ThousandsSeparator
        End Get
        Set(value As Boolean)
            MyBase.ThousandsSeparator = value
        End Set
    End Property


    ''' <summary>
    ''' DefaultValue(True) matches what the parameterless constructor sets.
    ''' </summary>
    <DefaultValue(True)>
    <Category("Sollania FrontEnd Library")>
    Public Overloads Property R_ThousandsSeparator As Boolean
        Get
            Return ThousandsSeparator
        End Get
        Set(value As Boolean)
            ThousandsSeparator = value
        End Set
    End Property

    <DefaultValue(False)>
    <Browsable(True)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_OverrideDecimalPlaces As Boolean
        Get
            Return _OverrideDecimalPlaces
        End Get
        Set(value As Boolean)
            _OverrideDecimalPlaces = value
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableADD As Boolean Implements R_IEnableGridViewColumn.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(value As Boolean)
            _ADD = value
        End Set
    End Property

    <DefaultValue(False)>
    <Category("Sollania FrontEnd Library")>
    Public Property R_EnableEDIT As Boolean Implements R_IEnableGridViewColumn.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(value As Boolean)
            _EDIT = value
        End Set
    End Property

    <Category("Sollania Resource Language")>
    <Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(value As String)
            _ResourceId = value
        End Set
    End Property

    ''' <summary>
    ''' Only this constructor turns the separator on and sets a plain "{0:N}" format. The
    ''' two-parameter constructor keeps the base defaults.
    ''' </summary>
    Public Sub New()
        R_ThousandsSeparator = True
        FormatString = "{0:N}"
    End Sub

    ''' <summary>
    ''' Both parameters go to the base constructor unchanged, with no extra setup.
    ''' </summary>
    Public Sub New(pcParam1 As String, pcParam2 As String)
        MyBase.New(pcParam1, pcParam2)
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' The format is left alone in the designer and when no master template is attached.
        If OwnerTemplate.MasterTemplate IsNot Nothing Then
            If Not OwnerTemplate.MasterTemplate.Owner.IsDesignMode Then
                ' Unless overridden, any nonzero DecimalPlaces is replaced by the culture's digit
                ' count. With NumberDecimalDigits 2, FormatString becomes "{0:N2}" and
                ' DecimalPlaces becomes 2.
                If Not Me.R_OverrideDecimalPlaces And DecimalPlaces <> 0 Then
                    FormatString = "{0:N" + R_GlobalVar.CultureFormat.NumberFormat.NumberDecimalDigits.ToString() + "}"
                    DecimalPlaces = R_GlobalVar.CultureFormat.NumberFormat.NumberDecimalDigits
                Else
                    ' Reached when overriding, or when DecimalPlaces is 0. DecimalPlaces 4 gives
                    ' "{0:N4}", and 0 gives "{0:N0}" whatever the override flag says.
                    FormatString = "{0:N" & DecimalPlaces & "}"
                End If
            End If
        End If
    End Sub


End Class
