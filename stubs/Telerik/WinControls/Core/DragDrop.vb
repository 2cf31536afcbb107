' Stand-in for the element drag-and-drop service of the third-party WinForms UI library that R_FrontEnd is built
' on (namespace Telerik.WinControls): a drag follows the mouse across the RadControls of the open forms.
Imports System.ComponentModel

Namespace Telerik.WinControls

    Public Class RadDragEventArgs
        Inherits CancelEventArgs

        Public Sub New(poDragInstance As Object)
            DragInstance = poDragInstance
        End Sub

        ''' <summary>What is dragged (an element, or an object the owning control chose).</summary>
        Public ReadOnly Property DragInstance As Object
    End Class

    Public Class RadDragDropEventArgs
        Inherits RadDragEventArgs

        Public Sub New(poDragInstance As Object, poHitTarget As Object)
            MyBase.New(poDragInstance)
            HitTarget = poHitTarget
        End Sub

        ''' <summary>The element under the mouse (RadControl.ElementFromPoint of the control there).</summary>
        Public ReadOnly Property HitTarget As Object
    End Class

    Public Class RadDragOverEventArgs
        Inherits RadDragDropEventArgs

        Public Sub New(poDragInstance As Object, poHitTarget As Object)
            MyBase.New(poDragInstance, poHitTarget)
            CanDrop = poHitTarget IsNot Nothing
        End Sub

        ''' <summary>True when there is a target; the handlers decide.</summary>
        Public Property CanDrop As Boolean
    End Class

    Public Class RadDropEventArgs
        Inherits RadDragDropEventArgs

        Public Sub New(poDragInstance As Object, poHitTarget As Object, poDropLocation As Point)
            MyBase.New(poDragInstance, poHitTarget)
            DropLocation = poDropLocation
        End Sub

        ''' <summary>The mouse position relative to the target element's top left corner.</summary>
        Public ReadOnly Property DropLocation As Point
        ''' <summary>Set by a handler that did the drop itself, so the service's owner does nothing more.</summary>
        Public Property Handled As Boolean
    End Class

    Public Class PreviewDragStartEventArgs
        Inherits CancelEventArgs

        Public Sub New(poDragInstance As Object)
            DragInstance = poDragInstance
        End Sub

        Public ReadOnly Property DragInstance As Object
        Public Property CanStart As Boolean = True
    End Class

    Public Class PreviewDragHintEventArgs
        Inherits EventArgs

        Public Sub New(poDragInstance As Object)
            DragInstance = poDragInstance
        End Sub

        Public ReadOnly Property DragInstance As Object
        ''' <summary>A picture of the dragged object; the pointer here stays the system one (arrow, or No).</summary>
        Public Property DragHint As Bitmap
        Public Property UseDefaultHint As Boolean = True
    End Class

    ''' <summary>
    ''' Drags an object while the left mouse button is held. Start asks PreviewDragStart; once the mouse has moved
    ''' past the system drag size, PreviewDragHint asks for a picture of it, PreviewDragOver asks at every move
    ''' whether the element under the mouse takes the drop, and releasing the button over such an element raises
    ''' PreviewDragDrop. The targets are what RadControl.ElementFromPoint returns in the open forms. The mouse is
    ''' polled, so the drag goes on whichever control receives the mouse messages.
    ''' </summary>
    Public Class RadDragDropService
        Private WithEvents _Timer As New Timer With {.Interval = 20}
        Private _DragInstance As Object
        Private _StartPoint As Point
        Private _Started As Boolean
        Private _HitTarget As RadElement
        Private _HitLocation As Point
        Private _CanDrop As Boolean

        Public Event PreviewDragStart As EventHandler(Of PreviewDragStartEventArgs)
        Public Event PreviewDragHint As EventHandler(Of PreviewDragHintEventArgs)
        Public Event PreviewDragOver As EventHandler(Of RadDragOverEventArgs)
        Public Event PreviewDragDrop As EventHandler(Of RadDropEventArgs)

        Public ReadOnly Property DragInstance As Object
            Get
                Return _DragInstance
            End Get
        End Property

        Public ReadOnly Property IsDragging As Boolean
            Get
                Return _DragInstance IsNot Nothing
            End Get
        End Property

        ''' <summary>Begins dragging poDragInstance unless a PreviewDragStart handler refuses.</summary>
        Public Overridable Sub Start(poDragInstance As Object)
            [Stop]()
            Dim loArgs As New PreviewDragStartEventArgs(poDragInstance)
            OnPreviewDragStart(loArgs)
            If loArgs.Cancel OrElse Not loArgs.CanStart Then Return
            _DragInstance = poDragInstance
            _StartPoint = Cursor.Position
            _Timer.Start()
        End Sub

        ''' <summary>Ends the drag without a drop.</summary>
        Public Sub [Stop]()
            _Timer.Stop()
            _DragInstance = Nothing
            _Started = False
            _HitTarget = Nothing
            _CanDrop = False
            Cursor.Current = Cursors.Default
        End Sub

        Private Sub _Timer_Tick(sender As Object, e As EventArgs) Handles _Timer.Tick
            Dim loScreen As Point = Cursor.Position
            If (Control.MouseButtons And MouseButtons.Left) = 0 Then
                If _Started Then
                    DragOverAt(loScreen)
                    If _CanDrop Then OnPreviewDragDrop(New RadDropEventArgs(_DragInstance, _HitTarget, _HitLocation))
                End If
                [Stop]()
                Return
            End If
            If Not _Started Then
                If Math.Abs(loScreen.X - _StartPoint.X) < SystemInformation.DragSize.Width AndAlso
                   Math.Abs(loScreen.Y - _StartPoint.Y) < SystemInformation.DragSize.Height Then Return
                _Started = True
                OnPreviewDragHint(New PreviewDragHintEventArgs(_DragInstance))
            End If
            DragOverAt(loScreen)
        End Sub

        Private Sub DragOverAt(poScreen As Point)
            _HitTarget = Nothing
            Dim loControl As Control = ControlAt(poScreen)
            Do While loControl IsNot Nothing AndAlso Not TypeOf loControl Is RadControl
                loControl = loControl.Parent
            Loop
            If loControl IsNot Nothing Then
                Dim loPoint As Point = loControl.PointToClient(poScreen)
                _HitTarget = DirectCast(loControl, RadControl).ElementFromPoint(loPoint)
                If _HitTarget IsNot Nothing Then _HitLocation = New Point(loPoint.X - _HitTarget.Bounds.X, loPoint.Y - _HitTarget.Bounds.Y)
            End If
            Dim loArgs As New RadDragOverEventArgs(_DragInstance, _HitTarget)
            OnPreviewDragOver(loArgs)
            _CanDrop = loArgs.CanDrop AndAlso Not loArgs.Cancel
            Cursor.Current = If(_CanDrop, Cursors.Default, Cursors.No)
        End Sub

        ''' <summary>The deepest visible control at a screen point, searched from the top-level open forms.</summary>
        Private Shared Function ControlAt(poScreen As Point) As Control
            For Each loForm As Form In Application.OpenForms
                If loForm.TopLevel AndAlso loForm.Visible AndAlso loForm.Bounds.Contains(poScreen) Then
                    Dim loControl As Control = loForm
                    Do
                        Dim loChild As Control = loControl.GetChildAtPoint(loControl.PointToClient(poScreen), GetChildAtPointSkip.Invisible)
                        If loChild Is Nothing Then Return loControl
                        loControl = loChild
                    Loop
                End If
            Next
            Return Nothing
        End Function

        Protected Overridable Sub OnPreviewDragStart(e As PreviewDragStartEventArgs)
            RaiseEvent PreviewDragStart(Me, e)
        End Sub

        Protected Overridable Sub OnPreviewDragHint(e As PreviewDragHintEventArgs)
            RaiseEvent PreviewDragHint(Me, e)
        End Sub

        Protected Overridable Sub OnPreviewDragOver(e As RadDragOverEventArgs)
            RaiseEvent PreviewDragOver(Me, e)
        End Sub

        ''' <summary>Raises PreviewDragDrop; an owner overrides it to do its own drop when no handler set Handled.</summary>
        Protected Overridable Sub OnPreviewDragDrop(e As RadDropEventArgs)
            RaiseEvent PreviewDragDrop(Me, e)
        End Sub
    End Class

End Namespace
