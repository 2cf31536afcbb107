' Stand-in for the painted elements, primitives and dock layout of the third-party WinForms UI library that
' R_FrontEnd is built on (namespaces Telerik.WinControls.UI, .Primitives and .Layouts).
Imports System.Drawing.Drawing2D

Namespace Telerik.WinControls.UI

    Public Class UIItemBase
        Inherits RadItem
    End Class

    ''' <summary>
    ''' The usual painted element: fill (BackColor), image and text laid out by TextImageRelation, border.
    ''' Its desired size is the larger of its children and its text plus image.
    ''' </summary>
    Public Class LightVisualElement
        Inherits UIItemBase

        Public Shared ReadOnly ImageAlignmentProperty As RadProperty = RegisterProperty("ImageAlignment", GetType(ContentAlignment), GetType(LightVisualElement), ContentAlignment.MiddleLeft)
        Public Shared ReadOnly TextImageRelationProperty As RadProperty = RegisterProperty("TextImageRelation", GetType(TextImageRelation), GetType(LightVisualElement), TextImageRelation.Overlay)
        Public Shared ReadOnly DrawFillProperty As RadProperty = RegisterProperty("DrawFill", GetType(Boolean), GetType(LightVisualElement), True)
        Public Shared ReadOnly BorderColorProperty As RadProperty = RegisterProperty("BorderColor", GetType(Color), GetType(LightVisualElement), SystemColors.ControlDark)

        Public Property ImageAlignment As ContentAlignment
            Get
                Return GetValue(ImageAlignmentProperty)
            End Get
            Set(value As ContentAlignment)
                SetValue(ImageAlignmentProperty, value)
            End Set
        End Property

        Public Property TextImageRelation As TextImageRelation
            Get
                Return GetValue(TextImageRelationProperty)
            End Get
            Set(value As TextImageRelation)
                SetValue(TextImageRelationProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' TextWrap and DrawBorder are plain properties in this stub, so setting them neither
        ''' measures nor paints the element again. In the library they are element properties that
        ''' trigger a new layout or a repaint when they change.
        ''' </summary>
        Public Property TextWrap As Boolean
        Public Property DrawBorder As Boolean

        ''' <summary>In the property bag (as BorderColor), so a subclass may set it in CreateChildElements.</summary>
        Public Property DrawFill As Boolean
            Get
                Return GetValue(DrawFillProperty)
            End Get
            Set(value As Boolean)
                SetValue(DrawFillProperty, value)
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return GetValue(BorderColorProperty)
            End Get
            Set(value As Color)
                SetValue(BorderColorProperty, value)
            End Set
        End Property

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Dim loChildren As SizeF = MyBase.MeasureOverride(availableSize)
            Dim loImage As SizeF = If(Image Is Nothing, SizeF.Empty, CType(Image.Size, SizeF))
            Dim loText As SizeF = MeasureText(availableSize.Width - loImage.Width, TextWrap)
            Return New SizeF(Math.Max(loChildren.Width, loImage.Width + loText.Width), Math.Max(loChildren.Height, Math.Max(loImage.Height, loText.Height)))
        End Function

        Protected Overrides Sub PaintElement(g As Graphics)
            Dim loBounds As Rectangle = Bounds
            If DrawFill AndAlso BackColor.A > 0 Then
                Using loBrush As New SolidBrush(BackColor)
                    g.FillRectangle(loBrush, loBounds)
                End Using
            End If
            Dim loArea As Rectangle = Rectangle.Intersect(loBounds, New Rectangle(loBounds.X + Padding.Left, loBounds.Y + Padding.Top,
                                                                                   loBounds.Width - Padding.Horizontal, loBounds.Height - Padding.Vertical))
            Dim loTextArea As Rectangle = loArea
            If Image IsNot Nothing Then
                Dim loImageArea As Rectangle = loArea
                Dim liWidth As Integer = Math.Min(Image.Width, loArea.Width)
                If TextImageRelation = TextImageRelation.ImageBeforeText Then
                    loImageArea.Width = liWidth
                    loTextArea = New Rectangle(loArea.X + liWidth, loArea.Y, loArea.Width - liWidth, loArea.Height)
                ElseIf TextImageRelation = TextImageRelation.TextBeforeImage Then
                    loImageArea = New Rectangle(loArea.Right - liWidth, loArea.Y, liWidth, loArea.Height)
                    loTextArea.Width -= liWidth
                End If
                g.DrawImage(Image, AlignRectangle(Image.Size, loImageArea, ImageAlignment))
            End If
            PaintText(g, loTextArea, TextWrap)
            If DrawBorder Then
                Using loPen As New Pen(BorderColor)
                    g.DrawRectangle(loPen, loBounds.X, loBounds.Y, loBounds.Width - 1, loBounds.Height - 1)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>Shows one element (the viewport) with an optional fill and border.</summary>
    Public Class RadScrollViewer
        Inherits LightVisualElement

        ''' <summary>
        ''' Unlike the library's scroll viewer, this one never scrolls. The viewport is laid out as
        ''' an ordinary child, with no offset and no scroll bars.
        ''' </summary>
        Public Sub New(poViewport As RadElement)
            DrawBorder = True
            Children.Add(poViewport)
        End Sub

        Public Property ShowBorder As Boolean
            Get
                Return DrawBorder
            End Get
            Set(value As Boolean)
                DrawBorder = value
            End Set
        End Property

        Public Property ShowFill As Boolean
            Get
                Return DrawFill
            End Get
            Set(value As Boolean)
                DrawFill = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Position of a scroll bar. The owning control maps Value onto the WinForms scroll bar it shows, and
    ''' follows ValueChanged to move it when the code sets Value.
    ''' </summary>
    Public Class RadScrollBarElement
        Inherits LightVisualElement

        Private _Value As Integer

        Public Event ValueChanged As EventHandler

        Public Property Value As Integer
            Get
                Return _Value
            End Get
            Set(value As Integer)
                If value = _Value Then Return
                _Value = value
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>Places each child at its desired size, aligned in the panel by Alignment.</summary>
    Public Class ImageAndTextLayoutPanel
        Inherits LightVisualElement

        Private _Alignment As ContentAlignment = ContentAlignment.MiddleLeft

        Public Property Alignment As ContentAlignment
            Get
                Return _Alignment
            End Get
            Set(value As ContentAlignment)
                _Alignment = value
                InvalidateMeasure()
            End Set
        End Property

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            For Each loChild As RadElement In Children
                loChild.Arrange(AlignRectangle(New SizeF(Math.Min(loChild.DesiredSize.Width, poClient.Width), Math.Min(loChild.DesiredSize.Height, poClient.Height)), poClient, _Alignment))
            Next
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.Primitives

    Public Class BasePrimitive
        Inherits VisualElement
    End Class

    ''' <summary>Fills its bounds with BackColor; GradientStyles.Linear with two or more colours shades it downwards.</summary>
    Public Class FillPrimitive
        Inherits BasePrimitive


        Public Property GradientStyle As GradientStyles = GradientStyles.Linear
        Public Property NumberOfColors As Integer = 2

        Protected Overrides Sub PaintElement(g As Graphics)
            If BackColor.A = 0 Then Return
            If GradientStyle = GradientStyles.Linear AndAlso NumberOfColors > 1 Then
                ' The library blends BackColor through BackColor2 to BackColor4 according to
                ' NumberOfColors. This stub ignores those colours. With two or more colours it
                ' always shades from a lightened BackColor at the top down to BackColor.
                Using loBrush As New LinearGradientBrush(Bounds, ControlPaint.LightLight(BackColor), BackColor, LinearGradientMode.Vertical)
                    g.FillRectangle(loBrush, Bounds)
                End Using
            Else
                Using loBrush As New SolidBrush(BackColor)
                    g.FillRectangle(loBrush, Bounds)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>Draws a line round its bounds in ForeColor; OuterInnerBorders adds an inner line in BackColor.</summary>
    Public Class BorderPrimitive
        Inherits BasePrimitive


        Public Sub New()
            SetDefaultValueOverride(ForeColorProperty, SystemColors.ControlDark)
        End Sub

        Public Property BoxStyle As BorderBoxStyle = BorderBoxStyle.SingleBorder

        Protected Overrides Sub PaintElement(g As Graphics)
            Dim loRect As Rectangle = Bounds
            Using loPen As New Pen(ForeColor)
                g.DrawRectangle(loPen, loRect.X, loRect.Y, loRect.Width - 1, loRect.Height - 1)
            End Using
            If BoxStyle = BorderBoxStyle.OuterInnerBorders AndAlso BackColor.A > 0 Then
                Using loPen As New Pen(BackColor)
                    g.DrawRectangle(loPen, loRect.X + 1, loRect.Y + 1, loRect.Width - 3, loRect.Height - 3)
                End Using
            End If
        End Sub
    End Class

    Public Class TextPrimitive
        Inherits BasePrimitive

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Return MeasureText(availableSize.Width, False)
        End Function

        Protected Overrides Sub PaintElement(g As Graphics)
            PaintText(g, Bounds, False)
        End Sub
    End Class

    Public Class ImagePrimitive
        Inherits BasePrimitive

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Return If(Image Is Nothing, SizeF.Empty, CType(Image.Size, SizeF))
        End Function

        Protected Overrides Sub PaintElement(g As Graphics)
            If Image IsNot Nothing Then g.DrawImage(Image, AlignRectangle(Image.Size, Bounds, ContentAlignment.MiddleCenter))
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.Layouts

    ''' <summary>
    ''' Docks its children in order to the side SetDock gave them (Left when none); with LastChildFill the last
    ''' child takes the space left.
    ''' </summary>
    Public Class DockLayoutPanel
        Inherits RadElement

        Public Shared ReadOnly DockProperty As RadProperty = RegisterProperty("Dock", GetType(Dock), GetType(DockLayoutPanel), Dock.Left)

        Public Property LastChildFill As Boolean = True

        Public Shared Sub SetDock(poElement As RadElement, peDock As Dock)
            poElement.SetValue(DockProperty, peDock)
        End Sub

        Public Shared Function GetDock(poElement As RadElement) As Dock
            Return poElement.GetValue(DockProperty)
        End Function

        Protected Overrides Function MeasureOverride(availableSize As SizeF) As SizeF
            Dim lnUsedWidth, lnUsedHeight, lnMaxWidth, lnMaxHeight As Single
            For Each loChild As RadElement In Children
                loChild.Measure(New SizeF(Math.Max(0, availableSize.Width - lnUsedWidth), Math.Max(0, availableSize.Height - lnUsedHeight)))
                Dim loWanted As SizeF = loChild.DesiredSize
                If GetDock(loChild) = Dock.Left OrElse GetDock(loChild) = Dock.Right Then
                    lnMaxHeight = Math.Max(lnMaxHeight, lnUsedHeight + loWanted.Height)
                    lnUsedWidth += loWanted.Width
                Else
                    lnMaxWidth = Math.Max(lnMaxWidth, lnUsedWidth + loWanted.Width)
                    lnUsedHeight += loWanted.Height
                End If
            Next
            Return New SizeF(Math.Max(lnMaxWidth, lnUsedWidth), Math.Max(lnMaxHeight, lnUsedHeight))
        End Function

        Protected Overrides Sub ArrangeChildren(poClient As RectangleF)
            Dim loRest As RectangleF = poClient
            For liIndex As Integer = 0 To Children.Count - 1
                Dim loChild As RadElement = Children(liIndex)
                If LastChildFill AndAlso liIndex = Children.Count - 1 Then
                    loChild.Arrange(loRest)
                    Exit For
                End If
                Dim lnWidth As Single = Math.Min(loChild.DesiredSize.Width, loRest.Width)
                Dim lnHeight As Single = Math.Min(loChild.DesiredSize.Height, loRest.Height)
                Select Case GetDock(loChild)
                    Case Dock.Left
                        loChild.Arrange(New RectangleF(loRest.X, loRest.Y, lnWidth, loRest.Height))
                        loRest = New RectangleF(loRest.X + lnWidth, loRest.Y, loRest.Width - lnWidth, loRest.Height)
                    Case Dock.Right
                        loChild.Arrange(New RectangleF(loRest.Right - lnWidth, loRest.Y, lnWidth, loRest.Height))
                        loRest.Width -= lnWidth
                    Case Dock.Top
                        loChild.Arrange(New RectangleF(loRest.X, loRest.Y, loRest.Width, lnHeight))
                        loRest = New RectangleF(loRest.X, loRest.Y + lnHeight, loRest.Width, loRest.Height - lnHeight)
                    Case Dock.Bottom
                        loChild.Arrange(New RectangleF(loRest.X, loRest.Bottom - lnHeight, loRest.Width, lnHeight))
                        loRest.Height -= lnHeight
                End Select
            Next
        End Sub
    End Class

End Namespace
