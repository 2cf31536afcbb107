' Stand-in for the forms, shapes and tool tip of the third-party WinForms UI library that R_FrontEnd is built on
' (namespaces Telerik.WinControls and Telerik.WinControls.UI): plain WinForms Form and ToolTip underneath.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Telerik.WinControls

    ''' <summary>An outline for a form or element, given as a path for a bounds rectangle.</summary>
    Public MustInherit Class ElementShape
        Inherits Component

        Public MustOverride Function CreatePath(poBounds As Rectangle) As GraphicsPath
    End Class

    ''' <summary>A rectangle with rounded corners of Radius pixels.</summary>
    Public Class RoundRectShape
        Inherits ElementShape

        Public Sub New()
        End Sub

        Public Sub New(poContainer As IContainer)
            poContainer.Add(Me)
        End Sub

        Public Property Radius As Integer = 5

        Public Overrides Function CreatePath(poBounds As Rectangle) As GraphicsPath
            Dim loPath As New GraphicsPath()
            Dim liDiameter As Integer = Math.Max(1, Math.Min(Radius * 2, Math.Min(poBounds.Width, poBounds.Height)))
            loPath.AddArc(poBounds.X, poBounds.Y, liDiameter, liDiameter, 180, 90)
            loPath.AddArc(poBounds.Right - liDiameter, poBounds.Y, liDiameter, liDiameter, 270, 90)
            loPath.AddArc(poBounds.Right - liDiameter, poBounds.Bottom - liDiameter, liDiameter, liDiameter, 0, 90)
            loPath.AddArc(poBounds.X, poBounds.Bottom - liDiameter, liDiameter, liDiameter, 90, 90)
            loPath.CloseFigure()
            Return loPath
        End Function
    End Class

    ''' <summary>
    ''' A WinForms ToolTip. Built on a root element, Show(text) shows next to the mouse over that element's control;
    ''' otherwise over the active form.
    ''' </summary>
    Public Class RadToolTip
        Inherits ToolTip

        Private ReadOnly _Root As RootRadElement
        Private _ShownOn As Control

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(poContainer As IContainer)
            MyBase.New(poContainer)
        End Sub

        Public Sub New(poRoot As RootRadElement)
            MyBase.New()
            _Root = poRoot
        End Sub

        Public Overloads Sub Show(pcText As String)
            Dim loWindow As Control = If(_Root IsNot Nothing AndAlso _Root.ElementTree IsNot Nothing, _Root.ElementTree.Control, Form.ActiveForm)
            If loWindow Is Nothing AndAlso Application.OpenForms.Count > 0 Then loWindow = Application.OpenForms(0)
            If loWindow Is Nothing Then Return
            Hide()
            _ShownOn = loWindow
            Dim loPoint As Point = loWindow.PointToClient(Cursor.Position)
            loPoint.Offset(0, 20)
            MyBase.Show(pcText, loWindow, loPoint, AutoPopDelay)
        End Sub

        ''' <summary>Hides the tip Show(text) put up.</summary>
        Public Overloads Sub Hide()
            If _ShownOn Is Nothing Then Return
            MyBase.Hide(_ShownOn)
            _ShownOn = Nothing
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.UI

    ''' <summary>A WinForms Form whose outline (Region) follows Shape, recomputed when the size changes.</summary>
    Public Class ShapedForm
        Inherits Form

        Private _Shape As ElementShape

        Public Property Shape As ElementShape
            Get
                Return _Shape
            End Get
            Set(value As ElementShape)
                If value Is Nothing AndAlso _Shape IsNot Nothing Then Region = Nothing
                _Shape = value
                ApplyShape()
            End Set
        End Property

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ApplyShape()
        End Sub

        Private Sub ApplyShape()
            If _Shape Is Nothing Then Return
            Using loPath As GraphicsPath = _Shape.CreatePath(New Rectangle(Point.Empty, Me.Size))
                Region = New Region(loPath)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A plain WinForms form with a root element (RootElement) and ISupportInitializeNotification: Initialized is
    ''' raised at the end of every BeginInit/EndInit pair, or when the form is created if it never went through one.
    ''' </summary>
    Public Class RadForm
        Inherits ShapedForm
        Implements ISupportInitializeNotification

        Private ReadOnly _ElementTree As RadElementTree
        Private _InitCount As Integer
        Private _InitializedRaised As Boolean

        Public Event Initialized As EventHandler Implements ISupportInitializeNotification.Initialized

        Public Sub New()
            _ElementTree = New RadElementTree(Me)
        End Sub

        Public ReadOnly Property ElementTree As RadElementTree
            Get
                Return _ElementTree
            End Get
        End Property

        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _ElementTree.RootElement
            End Get
        End Property

        ''' <summary>Kept as set; there are no themes here.</summary>
        Public Property ThemeName As String

        Public ReadOnly Property IsInitialized As Boolean Implements ISupportInitializeNotification.IsInitialized
            Get
                Return _InitCount = 0
            End Get
        End Property

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
            _InitCount += 1
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            If _InitCount > 0 Then _InitCount -= 1
            If _InitCount = 0 Then OnInitialized(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnInitialized(e As EventArgs)
            _InitializedRaised = True
            RaiseEvent Initialized(Me, e)
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If Not _InitializedRaised AndAlso _InitCount = 0 Then OnInitialized(EventArgs.Empty)
        End Sub
    End Class

End Namespace
