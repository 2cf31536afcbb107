' Draws a dotted red border around the panel while it is selected. Selection is toggled by
' Ctrl+left click unless outside-only mode is on. A click selection also deselects and empties
' both flight selection lists held by the enclosing R_GolfReservation, then raises
' R_MouseSelectedChanged. That R_GolfReservation is found by walking up the Parent chain on first
' use, and the result is cached.
Imports System.Drawing.Drawing2D

Public Class R_SelectedPanel
    Private _IsSelected As Boolean
    Private _IsSelectedFromOutsideOnly As Boolean = False
    Public Event R_MouseSelectedChanged(ByVal poSender As Object)
    Private _GR As R_GolfReservation
    ''' <summary>
    ''' The lookup runs at most once; later reads return the cached control.
    ''' </summary>
    Private ReadOnly Property ParentGolfReserv As R_GolfReservation
        Get
            If _GR Is Nothing Then
                _GetGolfResvParent(Me)
            End If
            Return _GR
        End Get
    End Property
    ''' <summary>
    ''' The panel must sit somewhere inside an R_GolfReservation. The test compares exact types, so
    ''' a subclass of R_GolfReservation does not match.
    ''' </summary>
    Private Sub _GetGolfResvParent(ByVal poControl As Control)
        If poControl.GetType.Equals(GetType(R_GolfReservation)) Then
            _GR = CType(poControl, R_GolfReservation)
        Else
            _GetGolfResvParent(poControl.Parent)
        End If
    End Sub

    <System.ComponentModel.Category("Sollania")>
    Public Property R_IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            ' In the default mode, code may only clear the selection, because setting True is
            ' ignored. In outside-only mode any value is accepted, while clicks are ignored
            ' instead.
            If Not _IsSelectedFromOutsideOnly AndAlso value Then
                Exit Property
            End If

            _IsSelected = value
            ' False repaints only this panel, not its child controls.
            Me.Invalidate(False)
        End Set
    End Property

    Public Property R_IsSelectedFromOutsideOnly As Boolean
        Get
            Return _IsSelectedFromOutsideOnly
        End Get
        Set(ByVal value As Boolean)
            _IsSelectedFromOutsideOnly = value
        End Set
    End Property
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If _IsSelected = True Then
            Using _pen As New Pen(Color.Red, 3)
                _pen.DashStyle = DashStyle.Dot

                ' Shrinking by 2 keeps the outline inside the client area; for example, a 100x50
                ' panel gets a 98x48 rectangle drawn from the origin.
                e.Graphics.DrawRectangle(_pen, New Rectangle(0, 0, _
                                                             Me.Width - 2, Me.Height - 2))
            End Using
        End If
    End Sub

    Private Sub R_SelectedPanel_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If _IsSelectedFromOutsideOnly Then
            Exit Sub
        End If

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' Requires Control alone, so Ctrl+Shift or a plain click leaves the selection as
                ' it is.
                If Control.ModifierKeys = Keys.Control Then
                    _IsSelected = Not _IsSelected

                    ' Runs whether the click selects or deselects, so flight selections in both
                    ' lists are always cleared.
                    If ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Count > 0 Then
                        For Each loFlight As R_GolfFlight In ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights
                            loFlight.R_IsFlightSelected = False
                        Next

                        ParentGolfReserv._GlobalGolfVariable.R_BlockSelectedGolfFlights.Clear()
                    End If

                    If ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Count > 0 Then
                        For Each loFlight As R_GolfFlight In ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights
                            loFlight.R_IsFlightSelected = False
                        Next

                        ParentGolfReserv._GlobalGolfVariable.R_UnBlockSelectedGolfFlights.Clear()
                    End If

                    ' Repaints so the border appears or disappears before listeners are notified.
                    Me.Invalidate(False)

                    RaiseEvent R_MouseSelectedChanged(Me)
                End If

            Case Else

        End Select
    End Sub
End Class
