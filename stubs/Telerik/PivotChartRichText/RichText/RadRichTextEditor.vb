' Stand-in for the rich-text editor control of the third-party WinForms UI library that R_FrontEnd is built
' on (namespaces Telerik.WinControls.UI, Telerik.WinForms.RichTextEditor, Telerik.WinControls.RichTextEditor.UI,
' Telerik.WinForms.Documents.RichTextBoxCommands and .UI.Extensibility): a document shown and edited in a
' hosted RichTextBox, merge fields written as «Name», printing through System.Drawing.Printing.
Imports System.Drawing.Printing
Imports System.Text
Imports Telerik.WinControls
Imports Telerik.WinControls.RichTextEditor.UI
Imports Telerik.WinForms.Documents.Model
Imports Telerik.WinForms.Documents.RichTextBoxCommands
Imports Telerik.WinForms.Documents.UI.Extensibility
Imports Telerik.WinForms.RichTextEditor

Namespace Telerik.WinForms.Documents.RichTextBoxCommands

    ''' <summary>
    ''' Unlike the library's DeleteCommand, which is a full command that carries out a deletion,
    ''' this stub class has an empty body and serves only as a marker that CommandExecuted passes
    ''' on.
    ''' </summary>
    Public Class DeleteCommand
    End Class

    Public Class CommandExecutedEventArgs
        Inherits EventArgs

        Public Sub New(poCommand As Object)
            Command = poCommand
        End Sub

        Public ReadOnly Property Command As Object
    End Class

End Namespace

Namespace Telerik.WinControls.RichTextEditor.UI

    ''' <summary>A point in screen coordinates.</summary>
    Public Structure Point
        Public Sub New(pnX As Double, pnY As Double)
            X = pnX
            Y = pnY
        End Sub

        Public Property X As Double
        Public Property Y As Double

        Public Shared Widening Operator CType(poPoint As Point) As System.Drawing.Point
            Return New System.Drawing.Point(CInt(poPoint.X), CInt(poPoint.Y))
        End Operator
    End Structure

    ''' <summary>Shows the document: the hosted RichTextBox, scrolled by VerticalScrollOffset (its first visible line).</summary>
    Public Class DocumentPresenterBase
        Private ReadOnly _Box As RichTextBox

        Friend Sub New(poBox As RichTextBox)
            _Box = poBox
        End Sub

        Friend Property VerticalScrollOffset As Integer
            Get
                Return _Box.GetLineFromCharIndex(_Box.GetCharIndexFromPosition(New System.Drawing.Point(1, 1)))
            End Get
            Set(value As Integer)
                If value = VerticalScrollOffset OrElse _Box.GetFirstCharIndexFromLine(value) < 0 Then Return
                _Box.Select(_Box.GetFirstCharIndexFromLine(value), 0)
                _Box.ScrollToCaret()
            End Set
        End Property
    End Class

End Namespace

Namespace Telerik.WinForms.Documents.UI.Extensibility

    ''' <summary>A tool bar the editor shows next to a selection made with the mouse, and hides again.</summary>
    Public Interface ISelectionMiniToolBar
        Sub ShowMiniToolBar(poLocation As Point, poRichTextBox As RadRichTextBox)
        Sub HideMiniToolBar()
    End Interface

End Namespace

Namespace Telerik.WinForms.RichTextEditor

    ''' <summary>The element that carries the hosted RichTextBox; a right click there shows ContextMenu while IsContextMenuEnabled.</summary>
    Public Class RadRichTextBox
        Inherits Telerik.WinControls.UI.LightVisualElement

        Friend Sub New(poBox As RichTextBox)
            Children.Add(New RadHostItem(poBox))
            AddHandler poBox.MouseUp, Sub(s, e) If e.Button = MouseButtons.Right AndAlso IsContextMenuEnabled AndAlso ContextMenu IsNot Nothing Then ContextMenu.Show(poBox, e.Location)
        End Sub

        Public Property ContextMenu As ContextMenuStrip
        Public Property IsContextMenuEnabled As Boolean = True
    End Class

End Namespace

Namespace Telerik.WinControls.UI

    ''' <summary>The editor's element: the presenter, the selection mini tool bar and the vertical scroll position.</summary>
    Public Class RichTextEditorElement
        Inherits RadRichTextBox

        Friend Sub New(poBox As RichTextBox)
            MyBase.New(poBox)
            ActiveEditorPresenter = New DocumentPresenterBase(poBox)
            AddHandler poBox.VScroll, Sub() VerticalScrollBar.Value = ActiveEditorPresenter.VerticalScrollOffset
        End Sub

        Public ReadOnly Property ActiveEditorPresenter As DocumentPresenterBase

        Public ReadOnly Property VerticalScrollBar As New RadScrollBarElement()

        Public Property SelectionMiniToolBar As ISelectionMiniToolBar
    End Class

    ''' <summary>
    ''' The rich-text editor. Document is shown in a hosted RichTextBox (merge fields as «Name»); what the user
    ''' types there becomes the Document again when it is next read. CommandExecuted reports deletions.
    ''' </summary>
    Public Class RadRichTextEditor
        Inherits RadControl

        Private ReadOnly _Box As New RichTextBox With {.BorderStyle = BorderStyle.None, .HideSelection = False, .DetectUrls = False}
        Private _Document As RadDocument
        Private _ScaleFactor As New Telerik.WinForms.Documents.Model.SizeF(1, 1)

        Public Event CommandExecuted As EventHandler(Of CommandExecutedEventArgs)

        Public Sub New()
            _Box.Font = New DocSpan().GetFont()
            RichTextBoxElement = New RichTextEditorElement(_Box)
            RootElement.Children.Add(RichTextBoxElement)
            RootElement.Padding = New Padding(1)
            Document = New RadDocument()
            ' The library raises CommandExecuted after every command the editor runs, with that
            ' command. This stub raises it only when Delete or Backspace is released in the box,
            ' always with a new, bare DeleteCommand. It does so even if nothing was removed, for
            ' example in a read-only box or at the start of the text.
            AddHandler _Box.KeyUp, Sub(s, e) If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then RaiseEvent CommandExecuted(Me, New CommandExecutedEventArgs(New DeleteCommand()))
            AddHandler _Box.MouseUp, AddressOf OnBoxMouseUp
        End Sub

        Public ReadOnly Property RichTextBoxElement As RichTextEditorElement

        Public Property BorderColor As Color = Color.FromArgb(156, 189, 232)
        ''' <summary>Kept as set; the hosted box marks the selection in the system colour.</summary>
        Public Property SelectionFill As Color

        Public Property IsReadOnly As Boolean
            Get
                Return _Box.ReadOnly
            End Get
            Set(value As Boolean)
                _Box.ReadOnly = value
            End Set
        End Property

        Public Property ScaleFactor As Telerik.WinForms.Documents.Model.SizeF
            Get
                Return _ScaleFactor
            End Get
            Set(value As Telerik.WinForms.Documents.Model.SizeF)
                _ScaleFactor = value
                _Box.ZoomFactor = value.Width
            End Set
        End Property

        ''' <summary>The document, with the user's edits in the box taken in.</summary>
        Public Property Document As RadDocument
            Get
                If _Box.Modified Then
                    ReadBox()
                    _Box.Modified = False
                End If
                Return _Document
            End Get
            Set(value As RadDocument)
                _Document = If(value, New RadDocument())
                LoadElementTree()
            End Set
        End Property

        ''' <summary>Shows Document in the box again.</summary>
        Public Sub LoadElementTree()
            _Box.Rtf = ToRtf(_Document)
            _Box.Modified = False
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using loPen As New Pen(BorderColor)
                e.Graphics.DrawRectangle(loPen, 0, 0, Width - 1, Height - 1)
            End Using
        End Sub

        Private Sub OnBoxMouseUp(sender As Object, e As MouseEventArgs)
            Dim loToolBar As ISelectionMiniToolBar = RichTextBoxElement.SelectionMiniToolBar
            If loToolBar Is Nothing Then Return
            If _Box.SelectionLength = 0 Then
                loToolBar.HideMiniToolBar()
            Else
                Dim loScreen As System.Drawing.Point = _Box.PointToScreen(e.Location)
                loToolBar.ShowMiniToolBar(New RichTextEditor.UI.Point(loScreen.X, loScreen.Y + 16), RichTextBoxElement)
            End If
        End Sub

#Region "Document and box"
        ''' <summary>The document as RTF: one \par between paragraphs, a format group per span.</summary>
        Private Shared Function ToRtf(poDocument As RadDocument) As String
            Dim loFonts As New List(Of String) From {New DocSpan().FontFamily}, loColors As New List(Of Color) From {New DocSpan().ForeColor}
            Dim loBody As New StringBuilder()
            For Each loParagraph As DocParagraph In poDocument.Paragraphs
                If loBody.Length > 0 Then loBody.Append("\par" & vbLf)
                loBody.Append("\pard" & If(loParagraph.Alignment = HorizontalAlignment.Center, "\qc", If(loParagraph.Alignment = HorizontalAlignment.Right, "\qr", "\ql")))
                For Each loSpan As DocSpan In loParagraph.Spans
                    If Not loFonts.Contains(loSpan.FontFamily) Then loFonts.Add(loSpan.FontFamily)
                    If Not loColors.Contains(loSpan.ForeColor) Then loColors.Add(loSpan.ForeColor)
                    loBody.AppendFormat("{{\f{0}\fs{1}\cf{2}{3}{4}{5} ", loFonts.IndexOf(loSpan.FontFamily), CInt(loSpan.FontSize * 2), loColors.IndexOf(loSpan.ForeColor) + 1,
                                        If(loSpan.Bold, "\b", ""), If(loSpan.Italic, "\i", ""), If(loSpan.Underline, "\ul", ""))
                    For Each lcChar As Char In loSpan.DisplayText
                        Select Case lcChar
                            Case "\"c, "{"c, "}"c : loBody.Append("\" & lcChar)
                            Case vbTab(0) : loBody.Append("\tab ")
                            Case Else : loBody.Append(If(AscW(lcChar) < 128, lcChar.ToString(), "\u" & AscW(lcChar) & "?"))
                        End Select
                    Next
                    loBody.Append("}")
                Next
            Next
            Return "{\rtf1\ansi\deff0{\fonttbl" & String.Concat(loFonts.Select(Function(f, i) "{\f" & i & " " & f & ";}")) & "}{\colortbl ;" &
                   String.Concat(loColors.Select(Function(c) "\red" & c.R & "\green" & c.G & "\blue" & c.B & ";")) & "}" & loBody.ToString() & "}"
        End Function

        ''' <summary>Fills Document from the box: a paragraph per line, a span per run of one format, «Name» as merge fields.</summary>
        Private Sub ReadBox()
            Dim loDocument As RadDocument = _Document
            loDocument.Paragraphs.Clear()
            Dim lcText As String = _Box.Text
            Dim liStart As Integer = _Box.SelectionStart, liLength As Integer = _Box.SelectionLength
            Dim loParagraph As New DocParagraph()
            loDocument.Paragraphs.Add(loParagraph)
            Dim loRun As DocSpan = Nothing, loText As New StringBuilder()
            Dim EndRun As Action = Sub()
                                       If loRun IsNot Nothing Then loParagraph.Spans.AddRange(loRun.SplitFields(loText.ToString()))
                                       loRun = Nothing
                                       loText.Clear()
                                   End Sub
            For liIndex As Integer = 0 To lcText.Length - 1
                If lcText(liIndex) = vbLf Then
                    EndRun()
                    loParagraph = New DocParagraph()
                    loDocument.Paragraphs.Add(loParagraph)
                    Continue For
                End If
                _Box.Select(liIndex, 1)
                Dim loFont As Font = If(_Box.SelectionFont, _Box.Font)
                Dim loColor As Color = Color.FromArgb(255, _Box.SelectionColor)
                Dim lcFamily As String = If(String.IsNullOrEmpty(loFont.OriginalFontName), loFont.Name, loFont.OriginalFontName)
                If loRun Is Nothing Then loParagraph.Alignment = _Box.SelectionAlignment
                If loRun Is Nothing OrElse loRun.FontFamily <> lcFamily OrElse loRun.FontSize <> loFont.SizeInPoints OrElse loRun.Bold <> loFont.Bold OrElse
                   loRun.Italic <> loFont.Italic OrElse loRun.Underline <> loFont.Underline OrElse loRun.ForeColor.ToArgb() <> loColor.ToArgb() Then
                    EndRun()
                    loRun = New DocSpan With {.FontFamily = lcFamily, .FontSize = loFont.SizeInPoints, .Bold = loFont.Bold, .Italic = loFont.Italic,
                                              .Underline = loFont.Underline, .ForeColor = loColor}
                End If
                loText.Append(lcText(liIndex))
            Next
            EndRun()
            _Box.Select(liStart, liLength)
        End Sub
#End Region

        ''' <summary>Prints the document on pages of its section's size and margins, after the print dialog when asked.</summary>
        Public Sub Print(plShowPrintDialog As Boolean)
            Dim loDocument As RadDocument = Document
            Using loPrint As New PrintDocument()
                Dim loMargin As Telerik.WinForms.Documents.Layout.Padding = loDocument.SectionDefaultPageMargin
                Dim Hundredths As Func(Of Integer, Integer) = Function(n) CInt(n * 100 / 96)
                loPrint.DefaultPageSettings.PaperSize = New PaperSize("Custom", Hundredths(loDocument.SectionDefaultPageSize.Width), Hundredths(loDocument.SectionDefaultPageSize.Height))
                loPrint.DefaultPageSettings.Margins = New Margins(Hundredths(loMargin.Left), Hundredths(loMargin.Right), Hundredths(loMargin.Top), Hundredths(loMargin.Bottom))
                Dim loPages As List(Of List(Of PlacedText)) = Nothing, liPage As Integer
                AddHandler loPrint.BeginPrint, Sub()
                                                   loPages = Nothing
                                                   liPage = 0
                                               End Sub
                AddHandler loPrint.PrintPage, Sub(s, e)
                                                  If loPages Is Nothing Then loPages = loDocument.LayoutPages(e.Graphics, e.MarginBounds)
                                                  RadDocument.DrawPage(e.Graphics, loPages(liPage))
                                                  liPage += 1
                                                  e.HasMorePages = liPage < loPages.Count
                                              End Sub
                If plShowPrintDialog Then
                    Using loDialog As New PrintDialog With {.Document = loPrint, .UseEXDialog = True}
                        If loDialog.ShowDialog(Me) <> DialogResult.OK Then Return
                    End Using
                End If
                loPrint.Print()
            End Using
        End Sub
    End Class

End Namespace
