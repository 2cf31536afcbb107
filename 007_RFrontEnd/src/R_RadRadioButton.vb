' A Telerik radio button that can be tied to one conductor, either an R_Conductor or an
' R_ConductorGrid, and marked for the conductor's add, edit, other and has-data groups. Each
' enable flag setter needs a conductor first. It takes whichever conductor is stored and saves the
' flag. Only when the flag is True does it hand the control to that conductor's matching Collect
' method. ADD and EDIT exclude OTHER, and OTHER excludes them, so a button joins either the
' add/edit groups or the other group. R_FontType is pushed through R_RadControlExt.setFont when
' set, and R_RadControlExt.setTextLanguageBased is called once initialization ends outside the
' designer if the button has text.
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives
Imports System.ComponentModel

<ToolboxBitmap(GetType(Telerik.WinControls.UI.RadRadioButton))> _
Public Class R_RadRadioButton
    Inherits Telerik.WinControls.UI.RadRadioButton
    Implements R_IResourceLanguage
    Implements R_IFontType
    Implements R_IEnableConductor

#Region " Declaration "
    ''' <summary>
    ''' Public fields that back the two conductor properties; writing them directly bypasses the
    ''' check that keeps only one of them set.
    ''' </summary>
    Public _Conductor As R_Conductor
    Public _ConductorGrid As R_ConductorGrid
    ''' <summary>
    ''' Flags returned by the enable properties; each stays False until its setter accepts a value
    ''' while a conductor is present.
    ''' </summary>
    Private _ADD As Boolean = False
    Private _EDIT As Boolean = False
    Private _OTHER As Boolean = False
    Private _HASDATA As Boolean = False

    Private _ResourceId As String
    Private _FontType As R_FontTypeEnumeration.eFontType
#End Region


#Region " Property "

#Region " R_ConductorSource "
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor Implements R_IEnableConductor.R_ConductorSource
        Get
            Return _Conductor
        End Get
        Set(ByVal Value As R_Conductor)
            ' A grid conductor already set blocks this assignment. A non-null value only raises a
            ' warning box, and Nothing is ignored silently, so the grid source must be cleared
            ' before switching to a plain conductor.
            If _ConductorGrid Is Nothing Then
                _Conductor = Value
            Else
                If Value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Source if Conductor Grid Source is set", MsgBoxStyle.Exclamation, "Warning")
                Else

                End If
            End If
        End Set
    End Property
#End Region

#Region " R_ConductorGridSource "
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorGridSource() As R_ConductorGrid Implements R_IEnableConductor.R_ConductorGridSource
        Get
            Return _ConductorGrid
        End Get
        Set(ByVal Value As R_ConductorGrid)
            ' Mirror of R_ConductorSource: a plain conductor already set blocks this assignment,
            ' and the plain source must be cleared before a grid conductor can be stored.
            If _Conductor Is Nothing Then
                _ConductorGrid = Value
            Else
                If Value IsNot Nothing Then
                    MsgBox("Cannot set Conductor Grid Source if Conductor Source is set", MsgBoxStyle.Exclamation, "Warning")
                Else

                End If
            End If
        End Set
    End Property
#End Region

#Region " R_EnableADD "

    <Category("Sollania FrontEnd Library")> _
    <DefaultValue(False)> _
    Public Property R_EnableADD() As Boolean Implements R_IEnableConductor.R_EnableADD
        Get
            Return _ADD
        End Get
        Set(ByVal Value As Boolean)
            ' Declared as Object, so CollectADD is resolved late bound on whichever conductor type
            ' is stored. If both public fields were filled directly, the plain conductor is used.
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                If LoopObject IsNot Nothing Then
                    ' While OTHER is True, every assignment, True or False, is refused with a
                    ' warning and _ADD keeps its value. Each True assignment calls CollectADD
                    ' again, and a False one only clears the flag without telling the conductor.
                    If R_EnableOTHER = False Then
                        _ADD = Value
                        If _ADD = True Then
                            LoopObject.CollectADD(Me)
                        End If
                    Else
                        MsgBox("You cannot set EnableADD Value as [TRUE] if you already set EnableOTHER property", MsgBoxStyle.Exclamation, "Warning")
                    End If
                End If
            Else
                ' Without any conductor the value is dropped after the warning, so a conductor
                ' source must be assigned before any enable flag is set.
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property

#End Region

#Region " R_EnableEDIT "
    <Category("Sollania FrontEnd Library")> _
    <DefaultValue(False)> _
    Public Property R_EnableEDIT() As Boolean Implements R_IEnableConductor.R_EnableEDIT
        Get
            Return _EDIT
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                If LoopObject IsNot Nothing Then
                    ' Same gate as R_EnableADD: OTHER being True blocks the change, and only a
                    ' True value calls CollectEDIT.
                    If R_EnableOTHER = False Then
                        _EDIT = Value
                        If _EDIT = True Then
                            LoopObject.CollectEDIT(Me)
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

#End Region

#Region " R_EnableOTHER "
    <Category("Sollania FrontEnd Library")> _
    <DefaultValue(False)> _
    Public Property R_EnableOTHER() As Boolean Implements R_IEnableConductor.R_EnableOTHER
        Get
            Return _OTHER
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                If LoopObject IsNot Nothing Then
                    ' Refused while either ADD or EDIT is True. For example, ADD False and EDIT
                    ' True gives the warning and leaves _OTHER unchanged.
                    If R_EnableADD = False And R_EnableEDIT = False Then
                        _OTHER = Value
                        If _OTHER = True Then
                            LoopObject.CollectOTHER(Me)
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
#End Region

#Region " R_EnableHASDATA "
    <Category("Sollania FrontEnd Library")> _
    <DefaultValue(False)> _
    Public Property R_EnableHASDATA() As Boolean Implements R_IEnableConductor.R_EnableHASDATA
        Get
            Return _HASDATA
        End Get
        Set(ByVal Value As Boolean)
            Dim LoopObject As Object = Nothing
            If _Conductor IsNot Nothing OrElse _ConductorGrid IsNot Nothing Then
                If _Conductor IsNot Nothing Then
                    LoopObject = DirectCast(_Conductor, R_Conductor)
                Else
                    LoopObject = DirectCast(_ConductorGrid, R_ConductorGrid)
                End If

                ' HASDATA has no exclusion with the other flags; it only needs a conductor, and a
                ' True value calls CollectHASDATA.
                If LoopObject IsNot Nothing Then
                    _HASDATA = Value
                    If _HASDATA = True Then
                        LoopObject.CollectHASDATA(Me)
                    End If
                End If
            Else
                MsgBox("Conductor Cannot Empty", MsgBoxStyle.Exclamation, "Warning")
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns the stock radio button's type name and ignores assignments, so this subclass uses
    ''' the base Telerik control's theme entries.
    ''' </summary>
    Public Overrides Property ThemeClassName() As String
        Get
            Return GetType(Telerik.WinControls.UI.RadRadioButton).FullName
        End Get
        Set(value As String)
        End Set
    End Property

#End Region

#Region " Font Resource Language "
    <Category("Sollania Resource Language"),
     Description("Resource Id that will be used to get the related language in resource file.")>
    Public Property R_ResourceId As String Implements R_IResourceLanguage.R_ResourceId
        Get
            Return _ResourceId
        End Get
        Set(value As String)
            _ResourceId = value
        End Set
    End Property
#End Region

#Region " Font Type "
    ''' <summary>
    ''' Font type that will be used in current control.
    ''' </summary>
    <Category("Sollania FrontEnd Library"),
     Description("Font type that will be used in current control."),
     DefaultValue(0)>
    Public Property R_FontType As R_FrontEnd.R_FontTypeEnumeration.eFontType Implements R_IFontType.R_FontType
        Get
            Return _FontType
        End Get
        Set(value As R_FrontEnd.R_FontTypeEnumeration.eFontType)
            ' The new type is stored before the call, so anything setFont reads through R_FontType
            ' sees the new value.
            Me._FontType = value
            R_RadControlExt.setFont(Me, Me)
        End Set
    End Property
#End Region

#Region " Methods "
    Private Sub R_RadRadioButton_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        ' Skipped in the designer and for empty text, so a button without a caption never reaches
        ' the language helper.
        If Not Me.DesignMode Then
            If Not String.IsNullOrEmpty(Me.Text) Then
                R_RadControlExt.setTextLanguageBased(Me, Me)
            End If
        End If
    End Sub
#End Region

End Class
