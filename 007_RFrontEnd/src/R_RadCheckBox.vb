' Extends the Telerik RadCheckBox with conductor registration, a resource id and a font type. As
' in the button and the calendar, each flag setter picks the assigned R_Conductor, or failing that
' the R_ConductorGrid, and makes a late-bound Collect call when the flag becomes True. The source
' setters keep only one source assigned at a time. At run time the Initialized handler translates
' non-empty text and turns on focus cues, but unlike the button it does not add the control to an
' inquiry list.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Telerik.WinControls.UI
<ToolboxBitmap(GetType(RadCheckBox))>
Public Class R_RadCheckBox
    Inherits Telerik.WinControls.UI.RadCheckBox
    Implements R_IResourceLanguage
    Implements R_IFontType
    Implements R_IEnableConductor

    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' These public fields back the two source properties, whose setters keep at most one of them
    ''' non-null.
    ''' </summary>
    Public _Conductor As R_Conductor
    ''' <summary>
    ''' ADD and EDIT cannot be on together with OTHER, while HASDATA is unrestricted.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False


    '------------ Part R_Conductor ---------------


    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(value As R_Conductor)
            ' While a grid source is present, a non-null value is refused with a warning, and
            ' Nothing is ignored.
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
            ' While a conductor source is present, a non-null grid source is refused with a
            ' warning.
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
            ' Declaring this as Object makes CollectADD late-bound, so either conductor type can
            ' be used.
            Dim lcls_Temp As Object = Nothing

            ' With no source, the value is dropped after a warning, so the designer must set the
            ' source before this flag.
            If (_Conductor IsNot Nothing) OrElse (_ConductorGrid IsNot Nothing) Then

                If _Conductor IsNot Nothing Then
                    lcls_Temp = _Conductor
                Else
                    lcls_Temp = _ConductorGrid
                End If

                If lcls_Temp IsNot Nothing Then
                    ' While OTHER is on, the assignment is refused even for False. Only True
                    ' registers, and False clears the flag without notifying the conductor.
                    If Not R_EnableOTHER Then
                        _ADD = value

                        If _ADD = True Then
                            lcls_Temp.CollectADD(Me)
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
                    ' This follows the same rules as R_EnableADD but registers through
                    ' CollectEDIT.
                    If Not R_EnableOTHER Then
                        _EDIT = value

                        If _EDIT = True Then
                            lcls_Temp.CollectEDIT(Me)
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
                    ' This is blocked while ADD or EDIT is on. For example, ADD=True followed by
                    ' OTHER=True shows the warning and leaves OTHER False.
                    If Not R_EnableADD And Not R_EnableEDIT Then
                        _OTHER = value

                        If _OTHER = True Then
                            lcls_Temp.CollectOTHER(Me)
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
                    ' The value is accepted regardless of the other flags, and True registers
                    ' through CollectHASDATA.
                    _HASDATA = value

                    If _HASDATA = True Then
                        lcls_Temp.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

    '------------ End R_Conductor ----------------

    Public Overrides Property ThemeClassName As String
        Get
            ' Theme lookup always uses RadCheckBox's full type name, and the empty setter discards
            ' any assigned value.
            Return GetType(RadCheckBox).FullName
        End Get
        Set(value As String)
        End Set
    End Property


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
            ' The font is reapplied at once through R_RadControlExt.setFont on every assignment.
            _FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property
#End Region

    Private Sub R_RadCheckBox_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' The handler runs only outside the designer. Both steps are skipped when Text is empty,
        ' so a checkbox without text keeps its default focus-cue setting.
        If Not DesignMode Then
            If Not String.IsNullOrEmpty(Me.Text) Then
                R_RadControlExt.setTextLanguageBased(Me, Me)
                Me.AllowShowFocusCues = True
            End If

        End If
    End Sub
End Class
