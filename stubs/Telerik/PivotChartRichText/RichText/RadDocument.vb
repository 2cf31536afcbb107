' Stand-in for the document model of the rich-text editor of the third-party WinForms UI library that
' R_FrontEnd is built on (namespaces Telerik.WinForms.Documents.Model and .Layout): a document of paragraphs
' of formatted text and merge fields, its page settings, mail merge and the page layout used for printing.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace Telerik.WinForms.Documents.Layout

    ''' <summary>Page margins in device-independent pixels (1/96 inch).</summary>
    Public Structure Padding
        Public Sub New(piAll As Integer)
            Me.New(piAll, piAll, piAll, piAll)
        End Sub

        Public Sub New(piLeft As Integer, piTop As Integer, piRight As Integer, piBottom As Integer)
            Left = piLeft
            Top = piTop
            Right = piRight
            Bottom = piBottom
        End Sub

        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Right As Integer
        Public ReadOnly Property Bottom As Integer
    End Structure

End Namespace

Namespace Telerik.WinForms.Documents.Model

    Public Enum DocumentLayoutMode
        Paged
        Flow
    End Enum

    Public Enum PaperTypes
        A4
        Letter
    End Enum

    Public NotInheritable Class PaperTypeConverter
        Private Sub New()
        End Sub

        ''' <summary>The paper's size in device-independent pixels (1/96 inch).</summary>
        Public Shared Function ToSize(pePaper As PaperTypes) As Drawing.Size
            Return If(pePaper = PaperTypes.Letter, New Drawing.Size(816, 1056), New Drawing.Size(794, 1123))
        End Function
    End Class

    ''' <summary>A zoom factor (1, 1 is 100%).</summary>
    Public Structure SizeF
        Public Sub New(pnWidth As Single, pnHeight As Single)
            Width = pnWidth
            Height = pnHeight
        End Sub

        Public ReadOnly Property Width As Single
        Public ReadOnly Property Height As Single
    End Structure

    ''' <summary>A run of text in one format, or a merge field (FieldName set; shown as «FieldName»).</summary>
    Friend Class DocSpan
        Friend Text As String = ""
        Friend FieldName As String
        Friend Bold, Italic, Underline As Boolean
        Friend FontFamily As String = "Calibri"
        Friend FontSize As Single = 11
        Friend ForeColor As Color = Color.Black

        Friend Function CloneWith(pcText As String, Optional pcFieldName As String = Nothing) As DocSpan
            Dim loSpan As DocSpan = DirectCast(MemberwiseClone(), DocSpan)
            loSpan.Text = pcText
            loSpan.FieldName = pcFieldName
            Return loSpan
        End Function

        Friend ReadOnly Property DisplayText As String
            Get
                Return If(FieldName Is Nothing, Text, "«" & FieldName & "»")
            End Get
        End Property

        Friend Function GetFont() As Font
            Return New Font(FontFamily, FontSize, If(Bold, FontStyle.Bold, FontStyle.Regular) Or If(Italic, FontStyle.Italic, FontStyle.Regular) Or If(Underline, FontStyle.Underline, FontStyle.Regular))
        End Function

        ''' <summary>pcText in this format, with each «Name» in it as a merge field.</summary>
        Friend Function SplitFields(pcText As String) As IEnumerable(Of DocSpan)
            Return Regex.Split(pcText, "(«[^«»]+»)").Where(Function(t) t <> "").
                Select(Function(t) If(t.StartsWith("«") AndAlso t.EndsWith("»"), CloneWith("", t.Substring(1, t.Length - 2)), CloneWith(t)))
        End Function
    End Class

    Friend Class DocParagraph
        Friend ReadOnly Spans As New List(Of DocSpan)
        Friend Alignment As HorizontalAlignment
        Friend PageBreakBefore As Boolean
    End Class

    ''' <summary>A piece of text placed on a page by RadDocument.LayoutPages.</summary>
    Friend Class PlacedText
        Friend Text As String
        Friend Font As Font
        Friend Color As Color
        Friend X, Y As Single
    End Class

    ''' <summary>
    ''' A document: paragraphs of formatted text and merge fields, the page size and margins of its section.
    ''' MailMerge fills the merge fields from the records of MailMergeDataSource.
    ''' </summary>
    Public Class RadDocument
        Private Shared ReadOnly _TextFormat As New StringFormat(StringFormat.GenericTypographic) With {
            .FormatFlags = StringFormat.GenericTypographic.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces}
        Friend ReadOnly Paragraphs As New List(Of DocParagraph)

        Public Property LayoutMode As DocumentLayoutMode
        ''' <summary>In device-independent pixels (1/96 inch).</summary>
        Public Property SectionDefaultPageSize As Drawing.Size = PaperTypeConverter.ToSize(PaperTypes.A4)
        Public Property SectionDefaultPageMargin As Layout.Padding = New Layout.Padding(96)
        Public ReadOnly Property MailMergeDataSource As New MailMergeDataSource()

        ''' <summary>A new empty document with the page settings of this one.</summary>
        Friend Function NewEmpty() As RadDocument
            Return New RadDocument With {.LayoutMode = LayoutMode, .SectionDefaultPageSize = SectionDefaultPageSize, .SectionDefaultPageMargin = SectionDefaultPageMargin}
        End Function

#Region "Mail merge"
        ''' <summary>One document with this one merged with every record in turn (each starting a new page when asked).</summary>
        Public Function MailMerge(Optional plStartEachRecordOnNewPage As Boolean = True) As RadDocument
            Dim loResult As RadDocument = NewEmpty()
            For Each loRecord As Object In MailMergeDataSource.Records
                loResult.AppendMerged(Me, loRecord, plStartEachRecordOnNewPage AndAlso loResult.Paragraphs.Count > 0)
            Next
            Return loResult
        End Function

        ''' <summary>This document merged with the data source's current record.</summary>
        Public Function MailMergeCurrentRecord() As RadDocument
            Dim loResult As RadDocument = NewEmpty()
            loResult.AppendMerged(Me, MailMergeDataSource.CurrentItem, False)
            Return loResult
        End Function

        Private Sub AppendMerged(poTemplate As RadDocument, poRecord As Object, plPageBreak As Boolean)
            For Each loParagraph As DocParagraph In poTemplate.Paragraphs
                Dim loMerged As New DocParagraph With {.Alignment = loParagraph.Alignment, .PageBreakBefore = loParagraph.PageBreakBefore OrElse plPageBreak}
                loMerged.Spans.AddRange(loParagraph.Spans.Select(Function(s) If(s.FieldName Is Nothing, s.CloneWith(s.Text), s.CloneWith(MailMergeDataSource.GetValue(poRecord, s.FieldName)))))
                Paragraphs.Add(loMerged)
                plPageBreak = False
            Next
        End Sub
#End Region

#Region "Page layout"
        ''' <summary>The text of the document placed line by line, word-wrapped in poArea, page after page.</summary>
        Friend Function LayoutPages(g As Graphics, poArea As RectangleF) As List(Of List(Of PlacedText))
            Dim loPages As New List(Of List(Of PlacedText)) From {New List(Of PlacedText)}
            Dim lnY As Single = poArea.Top
            For Each loParagraph As DocParagraph In Paragraphs
                If loParagraph.PageBreakBefore AndAlso loPages.Last().Count > 0 Then
                    loPages.Add(New List(Of PlacedText))
                    lnY = poArea.Top
                End If
                Dim loLine As New List(Of PlacedText)
                Dim lnX As Single = 0, lnHeight As Single = 0
                Dim FlushLine As Action =
                    Sub()
                        If lnHeight = 0 Then lnHeight = New DocSpan().GetFont().GetHeight(g)
                        If lnY + lnHeight > poArea.Bottom AndAlso loPages.Last().Count > 0 Then
                            loPages.Add(New List(Of PlacedText))
                            lnY = poArea.Top
                        End If
                        Dim lnShift As Single = (poArea.Width - lnX) * If(loParagraph.Alignment = HorizontalAlignment.Center, 0.5F, If(loParagraph.Alignment = HorizontalAlignment.Right, 1, 0))
                        For Each loText As PlacedText In loLine
                            loText.X += poArea.Left + lnShift
                            loText.Y = lnY
                        Next
                        loPages.Last().AddRange(loLine)
                        lnY += lnHeight
                        loLine = New List(Of PlacedText)
                        lnX = 0
                        lnHeight = 0
                    End Sub
                For Each loSpan As DocSpan In loParagraph.Spans
                    Dim loFont As Font = loSpan.GetFont()
                    For Each loWord As Match In Regex.Matches(loSpan.DisplayText, "\S+\s*|\s+")
                        Dim lnWidth As Single = g.MeasureString(loWord.Value, loFont, PointF.Empty, _TextFormat).Width
                        If lnX + lnWidth > poArea.Width AndAlso loLine.Count > 0 Then FlushLine()
                        loLine.Add(New PlacedText With {.Text = loWord.Value, .Font = loFont, .Color = loSpan.ForeColor, .X = lnX})
                        lnX += lnWidth
                        lnHeight = Math.Max(lnHeight, loFont.GetHeight(g))
                    Next
                Next
                FlushLine()
            Next
            Return loPages
        End Function

        Friend Shared Sub DrawPage(g As Graphics, poPage As List(Of PlacedText))
            For Each loText As PlacedText In poPage
                Using loBrush As New SolidBrush(loText.Color)
                    g.DrawString(loText.Text, loText.Font, loBrush, loText.X, loText.Y, _TextFormat)
                End Using
            Next
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The records of a mail merge (a list, or a DataTable's rows) and the current one; a merge field takes the
    ''' record's property or column of the same name.
    ''' </summary>
    Public Class MailMergeDataSource
        Private _ItemsSource As Object
        Private _Records As New List(Of Object)
        Private _Position As Integer

        Public Property ItemsSource As Object
            Get
                Return _ItemsSource
            End Get
            Set(value As Object)
                _ItemsSource = value
                _Records = If(value Is Nothing, New List(Of Object), DirectCast(ListBindingHelper.GetList(value), IEnumerable).Cast(Of Object).ToList())
                _Position = 0
            End Set
        End Property

        ''' <summary>Makes the next record current; False when there is none.</summary>
        Public Function MoveToNext() As Boolean
            If _Position >= _Records.Count - 1 Then Return False
            _Position += 1
            Return True
        End Function

        Friend ReadOnly Property Records As List(Of Object)
            Get
                Return _Records
            End Get
        End Property

        Friend ReadOnly Property CurrentItem As Object
            Get
                Return If(_Position < _Records.Count, _Records(_Position), Nothing)
            End Get
        End Property

        ''' <summary>The text of field pcField of poRecord; empty when the record lacks it or it is empty.</summary>
        Friend Shared Function GetValue(poRecord As Object, pcField As String) As String
            If poRecord Is Nothing Then Return ""
            Dim loProperty As PropertyDescriptor = TypeDescriptor.GetProperties(poRecord).Find(pcField, True)
            Dim loValue As Object = If(loProperty Is Nothing, Nothing, loProperty.GetValue(poRecord))
            Return If(loValue Is Nothing OrElse IsDBNull(loValue), "", Convert.ToString(loValue))
        End Function
    End Class

End Namespace
