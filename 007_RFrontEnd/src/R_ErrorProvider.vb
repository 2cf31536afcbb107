' Wraps the WinForms ErrorProvider and also records which controls currently carry a nonblank
' error, so all their messages can be collected as one R_Exception. SetError keeps the tracking
' list in step with the displayed errors. GetErrorList and R_HasError read the list back, and the
' conductor can empty it through _ClearControl. Assigning R_ConductorSource registers the provider
' with that conductor. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Design
Imports R_Common
Imports R_FrontEnd.Interface
Imports R_CommonFrontBackAPI

<ToolboxBitmap(GetType(ErrorProvider))> _
Public Class R_ErrorProvider
    Inherits ErrorProvider

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' The setter registers this provider each time a non-Nothing conductor is assigned; assigning
    ''' Nothing does not unregister it from a previous conductor.
    ''' </summary>
    Protected _Conductor As R_Conductor
    <Category("Sollania Conductor Source")>
    Public Property R_ConductorSource() As R_Conductor
        Get
            Return _Conductor
        End Get
        Set(ByVal value As R_Conductor)
            _Conductor = value
            If _Conductor IsNot Nothing Then
                _Conductor.CollectErrorProvider(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Controls in order of their first nonblank error; only the SetError overload and
    ''' _ClearControl change it.
    ''' </summary>
    Private _oControl As New List(Of Control)
    Private _lHasError As Boolean

    <Browsable(False)>
    Public ReadOnly Property R_HasError() As Boolean
        Get
            ' Computed on each read by rebuilding the whole error list.
            Return Me.GetErrorList().Haserror
        End Get
    End Property

    Public Overloads Sub SetError(ByVal poControl As Control, ByVal pcError As String)
        ' The base call runs first so the icon reflects the new text, whether or not the control
        ' is tracked.
        MyBase.SetError(poControl, pcError)
        If String.IsNullOrWhiteSpace(pcError) = False Then
            ' Duplicates are detected by reference, so distinct controls sharing a Name are each
            ' tracked.
            Dim loFind = _oControl.Where(Function(x) x Is poControl).Select(Function(x) x).FirstOrDefault
            If loFind Is Nothing Then
                _oControl.Add(poControl)
            End If
        Else
            _oControl.Remove(poControl)
        End If
    End Sub

    ''' <summary>
    ''' Each tracked control whose current error text is nonblank adds one entry with an empty key;
    ''' two errored controls give two entries and Haserror True, none gives an empty exception.
    ''' </summary>
    Public Overloads Function GetErrorList() As R_Common.R_Exception
        Dim loException As New R_Common.R_Exception()
        For Each loError In _oControl
            If String.IsNullOrWhiteSpace(GetError(loError)) = False Then
                loException.Add("", GetError(loError))
            End If
        Next
        Return loException
    End Function

    ''' <summary>
    ''' Only forgets the tracked controls; error texts already set on the base provider are left as
    ''' they are.
    ''' </summary>
    Friend Sub _ClearControl()
        _oControl.Clear()
    End Sub
End Class
