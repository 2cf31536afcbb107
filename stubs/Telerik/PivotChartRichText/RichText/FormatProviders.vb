' Stand-in for the document format providers of the rich-text editor of the third-party WinForms UI library
' that R_FrontEnd is built on (namespaces Telerik.WinForms.Documents.FormatProviders, .Html and
' .OpenXml.Docx): HTML in and out, and DOCX (a plain WordprocessingML package with real merge fields).
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Telerik.WinForms.Documents.Model

Namespace Telerik.WinForms.Documents.FormatProviders

    Public Interface IDocumentFormatProvider
        ''' <summary>The file extensions, with the dot, in lower case.</summary>
        ReadOnly Property SupportedExtensions As IEnumerable(Of String)
        Function Import(poInput As Stream) As RadDocument
        Function Import(paInput As Byte()) As RadDocument
        Sub Export(poDocument As RadDocument, poOutput As Stream)
    End Interface

    ''' <summary>The providers there are: one HTML and one DOCX provider.</summary>
    Public NotInheritable Class DocumentFormatProvidersManager
        Private Shared ReadOnly _Providers As IDocumentFormatProvider() = {New Html.HtmlFormatProvider(), New OpenXml.Docx.DocxFormatProvider()}

        Private Sub New()
        End Sub

        ''' <summary>The provider of an extension ("html" or ".html"); Nothing when none has it.</summary>
        Public Shared Function GetProviderByExtension(pcExtension As String) As IDocumentFormatProvider
            Dim lcExtension As String = "." & pcExtension.TrimStart("."c).ToLowerInvariant()
            Return _Providers.FirstOrDefault(Function(p) p.SupportedExtensions.Contains(lcExtension))
        End Function
    End Class

End Namespace

Namespace Telerik.WinForms.Documents.FormatProviders.Html

    Public Enum DocumentExportLevel
        Document
        Fragment
    End Enum

    ''' <summary>
    ''' Only Inline exists here, and Export never reads this setting, so style attributes are always
    ''' written; Telerik's enum also has Classes, which writes a style sheet of CSS classes instead.
    ''' </summary>
    Public Enum StylesExportMode
        Inline
    End Enum

    Public Class HtmlExportSettings
        ''' <summary>Document writes a whole page, Fragment only the paragraphs.</summary>
        Public Property DocumentExportLevel As DocumentExportLevel
        ''' <summary>Styles are written in style attributes.</summary>
        Public Property StylesExportMode As StylesExportMode
        ''' <summary>Bold, italic and underline as b, i and u tags rather than CSS.</summary>
        Public Property ExportFontStylesAsTags As Boolean
    End Class

    ''' <summary>
    ''' HTML: a p per paragraph, a span per run with its font, size and colour, merge fields as «Name».
    ''' Import reads p/div/h1-h6/li/br, b/strong, i/em, u, span and font with their styles.
    ''' </summary>
    Public Class HtmlFormatProvider
        Implements IDocumentFormatProvider

        Public Property ExportSettings As New HtmlExportSettings()

        Public ReadOnly Property SupportedExtensions As IEnumerable(Of String) Implements IDocumentFormatProvider.SupportedExtensions
            Get
                Return {".html", ".htm"}
            End Get
        End Property

#Region "Export"
        Public Sub Export(poDocument As RadDocument, poOutput As Stream) Implements IDocumentFormatProvider.Export
            Dim loHtml As New StringBuilder()
            For Each loParagraph As DocParagraph In poDocument.Paragraphs
                loHtml.Append("<p style=""margin:0;white-space:pre-wrap")
                If loParagraph.Alignment <> HorizontalAlignment.Left Then loHtml.Append(";text-align:" & loParagraph.Alignment.ToString().ToLowerInvariant())
                If loParagraph.PageBreakBefore Then loHtml.Append(";page-break-before:always")
                loHtml.Append(""">")
                For Each loSpan As DocSpan In loParagraph.Spans
                    loHtml.Append(SpanHtml(loSpan))
                Next
                loHtml.Append("</p>")
            Next
            Dim lcHtml As String = loHtml.ToString()
            If ExportSettings.DocumentExportLevel = DocumentExportLevel.Document Then lcHtml = "<html><head><meta charset=""utf-8""></head><body>" & lcHtml & "</body></html>"
            Dim laBytes As Byte() = New UTF8Encoding(False).GetBytes(lcHtml)
            poOutput.Write(laBytes, 0, laBytes.Length)
        End Sub

        Private Function SpanHtml(poSpan As DocSpan) As String
            Dim lcStyle As String = String.Format(CultureInfo.InvariantCulture, "font-family:'{0}';font-size:{1}pt;color:{2}", poSpan.FontFamily, poSpan.FontSize, ColorTranslator.ToHtml(Color.FromArgb(poSpan.ForeColor.ToArgb())))
            Dim lcText As String = WebUtility.HtmlEncode(poSpan.DisplayText)
            If ExportSettings.ExportFontStylesAsTags Then
                If poSpan.Underline Then lcText = "<u>" & lcText & "</u>"
                If poSpan.Italic Then lcText = "<i>" & lcText & "</i>"
                If poSpan.Bold Then lcText = "<b>" & lcText & "</b>"
            Else
                If poSpan.Bold Then lcStyle &= ";font-weight:bold"
                If poSpan.Italic Then lcStyle &= ";font-style:italic"
                If poSpan.Underline Then lcStyle &= ";text-decoration:underline"
            End If
            Return "<span style=""" & lcStyle & """>" & lcText & "</span>"
        End Function
#End Region

#Region "Import"
        Public Function Import(paInput As Byte()) As RadDocument Implements IDocumentFormatProvider.Import
            Return Import(New MemoryStream(paInput))
        End Function

        Public Function Import(poInput As Stream) As RadDocument Implements IDocumentFormatProvider.Import
            Dim lcHtml As String = New StreamReader(poInput, Encoding.UTF8).ReadToEnd()
            ' Style and head blocks are discarded rather than applied, so formatting given through
            ' CSS classes is lost on import; Telerik's HTML import applies such style sheets.
            lcHtml = Regex.Replace(lcHtml, "<(head|style|script)\b[\s\S]*?</\1>|<!--[\s\S]*?-->", "", RegexOptions.IgnoreCase)
            Dim loDocument As New RadDocument()
            Dim loParagraph As DocParagraph = Nothing
            Dim loFormats As New List(Of KeyValuePair(Of String, DocSpan)) From {New KeyValuePair(Of String, DocSpan)("", New DocSpan())}
            For Each loMatch As Match In Regex.Matches(lcHtml, "<(/?)(\w+)([^>]*)>|([^<]+)")
                Dim loFormat As DocSpan = loFormats.Last().Value
                If loMatch.Groups(4).Success Then
                    Dim lcText As String = WebUtility.HtmlDecode(Regex.Replace(loMatch.Value, "\s+", " "))
                    If loParagraph Is Nothing Then
                        If lcText.Trim() = "" Then Continue For
                        loParagraph = New DocParagraph()
                        loDocument.Paragraphs.Add(loParagraph)
                    End If
                    loParagraph.Spans.AddRange(loFormat.SplitFields(lcText))
                    Continue For
                End If
                Dim lcTag As String = loMatch.Groups(2).Value.ToLowerInvariant()
                Dim llBlock As Boolean = Regex.IsMatch(lcTag, "^(p|div|h[1-6]|li)$")
                ' Any other tag is skipped and only its text is kept, so tables, images, links and
                ' list numbering are flattened into plain paragraphs and runs; Telerik's HTML
                ' import builds tables and images from them.
                If Not llBlock AndAlso Not Regex.IsMatch(lcTag, "^(br|b|strong|i|em|u|span|font)$") Then Continue For
                If loMatch.Groups(1).Value = "/" Then
                    Dim liOpen As Integer = loFormats.FindLastIndex(Function(f) f.Key = lcTag)
                    If liOpen > 0 Then loFormats.RemoveRange(liOpen, loFormats.Count - liOpen)
                    If llBlock Then loParagraph = Nothing
                    Continue For
                End If
                Dim lcAttributes As String = loMatch.Groups(3).Value
                If llBlock OrElse lcTag = "br" Then
                    loParagraph = New DocParagraph With {.PageBreakBefore = Regex.IsMatch(lcAttributes, "page-break-before:\s*always", RegexOptions.IgnoreCase)}
                    Dim loAlign As Match = Regex.Match(lcAttributes, "text-align:\s*(center|right)", RegexOptions.IgnoreCase)
                    If loAlign.Success Then loParagraph.Alignment = If(loAlign.Groups(1).Value.ToLowerInvariant() = "center", HorizontalAlignment.Center, HorizontalAlignment.Right)
                    loDocument.Paragraphs.Add(loParagraph)
                    If lcTag = "br" Then Continue For
                End If
                loFormat = loFormat.CloneWith("")
                If lcTag = "b" OrElse lcTag = "strong" OrElse lcTag.StartsWith("h") Then loFormat.Bold = True
                If lcTag = "i" OrElse lcTag = "em" Then loFormat.Italic = True
                If lcTag = "u" Then loFormat.Underline = True
                ApplyStyle(loFormat, lcAttributes)
                loFormats.Add(New KeyValuePair(Of String, DocSpan)(lcTag, loFormat))
            Next
            If loDocument.Paragraphs.Count = 0 Then loDocument.Paragraphs.Add(New DocParagraph())
            Return loDocument
        End Function

        ''' <summary>The font styles of a tag's style attribute, and the face and color of a font tag.</summary>
        Private Shared Sub ApplyStyle(poFormat As DocSpan, pcAttributes As String)
            Dim Find As Func(Of String, String) = Function(p) Regex.Match(pcAttributes, p, RegexOptions.IgnoreCase).Groups(1).Value.Trim()
            If Find("font-weight:\s*(bold|[6-9]00)") <> "" Then poFormat.Bold = True
            If Find("font-style:\s*(italic)") <> "" Then poFormat.Italic = True
            If Find("text-decoration:[^;""']*(underline)") <> "" Then poFormat.Underline = True
            Dim loSize As Match = Regex.Match(pcAttributes, "font-size:\s*([\d.]+)(pt|px)", RegexOptions.IgnoreCase)
            If loSize.Success Then poFormat.FontSize = CSng(Double.Parse(loSize.Groups(1).Value, CultureInfo.InvariantCulture) * If(loSize.Groups(2).Value.ToLowerInvariant() = "px", 0.75, 1))
            Dim lcFamily As String = Find("font-family:\s*'?([^;,""']+)")
            If lcFamily = "" Then lcFamily = Find("face\s*=\s*[""']?([^""',]+)")
            If lcFamily <> "" Then poFormat.FontFamily = lcFamily
            Dim lcColor As String = Find("(?<![-\w])color\s*[:=]\s*[""']?(#[0-9a-f]{3,6}|[a-z]+)")
            If lcColor <> "" Then
                Try
                    poFormat.ForeColor = ColorTranslator.FromHtml(lcColor)
                Catch ex As Exception
                    ' An unknown colour name keeps the colour.
                End Try
            End If
        End Sub
#End Region
    End Class

End Namespace

Namespace Telerik.WinForms.Documents.FormatProviders.OpenXml.Docx

    ''' <summary>
    ''' DOCX: writes a WordprocessingML package (paragraphs, runs with bold, italic, underline, font, size and
    ''' colour, MERGEFIELD fields, page size and margins); reads the same from a .docx, simple and complex
    ''' fields included.
    ''' </summary>
    Public Class DocxFormatProvider
        Implements IDocumentFormatProvider

        Private Shared ReadOnly w As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
        Private Const C_Twips As Integer = 15

        Public ReadOnly Property SupportedExtensions As IEnumerable(Of String) Implements IDocumentFormatProvider.SupportedExtensions
            Get
                Return {".docx"}
            End Get
        End Property

#Region "Export"
        Public Sub Export(poDocument As RadDocument, poOutput As Stream) Implements IDocumentFormatProvider.Export
            Dim loBody As New XElement(w + "body")
            For Each loParagraph As DocParagraph In poDocument.Paragraphs
                Dim loProperties As New XElement(w + "pPr")
                If loParagraph.PageBreakBefore Then loProperties.Add(New XElement(w + "pageBreakBefore"))
                If loParagraph.Alignment <> HorizontalAlignment.Left Then loProperties.Add(New XElement(w + "jc", New XAttribute(w + "val", loParagraph.Alignment.ToString().ToLowerInvariant())))
                loBody.Add(New XElement(w + "p", loProperties, loParagraph.Spans.Select(AddressOf SpanXml)))
            Next
            Dim loMargin As Layout.Padding = poDocument.SectionDefaultPageMargin
            loBody.Add(New XElement(w + "sectPr",
                New XElement(w + "pgSz", New XAttribute(w + "w", poDocument.SectionDefaultPageSize.Width * C_Twips), New XAttribute(w + "h", poDocument.SectionDefaultPageSize.Height * C_Twips)),
                New XElement(w + "pgMar", New XAttribute(w + "top", loMargin.Top * C_Twips), New XAttribute(w + "right", loMargin.Right * C_Twips),
                                          New XAttribute(w + "bottom", loMargin.Bottom * C_Twips), New XAttribute(w + "left", loMargin.Left * C_Twips))))
            Using loZip As New ZipArchive(poOutput, ZipArchiveMode.Create, True)
                AddPart(loZip, "[Content_Types].xml", New XElement(XNamespace.Get("http://schemas.openxmlformats.org/package/2006/content-types") + "Types",
                    New XElement(XNamespace.Get("http://schemas.openxmlformats.org/package/2006/content-types") + "Default", New XAttribute("Extension", "rels"), New XAttribute("ContentType", "application/vnd.openxmlformats-package.relationships+xml")),
                    New XElement(XNamespace.Get("http://schemas.openxmlformats.org/package/2006/content-types") + "Default", New XAttribute("Extension", "xml"), New XAttribute("ContentType", "application/xml")),
                    New XElement(XNamespace.Get("http://schemas.openxmlformats.org/package/2006/content-types") + "Override", New XAttribute("PartName", "/word/document.xml"),
                                 New XAttribute("ContentType", "application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml"))))
                AddPart(loZip, "_rels/.rels", New XElement(XNamespace.Get("http://schemas.openxmlformats.org/package/2006/relationships") + "Relationships",
                    New XElement(XNamespace.Get("http://schemas.openxmlformats.org/package/2006/relationships") + "Relationship", New XAttribute("Id", "rId1"),
                                 New XAttribute("Type", "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"), New XAttribute("Target", "word/document.xml"))))
                AddPart(loZip, "word/document.xml", New XElement(w + "document", New XAttribute(XNamespace.Xmlns + "w", w.NamespaceName), loBody))
            End Using
        End Sub

        Private Shared Sub AddPart(poZip As ZipArchive, pcName As String, poXml As XElement)
            Using loStream As Stream = poZip.CreateEntry(pcName).Open()
                poXml.Save(loStream)
            End Using
        End Sub

        ''' <summary>A run, or for a merge field a simple MERGEFIELD field showing «Name».</summary>
        Private Shared Function SpanXml(poSpan As DocSpan) As XElement
            Dim loRun As New XElement(w + "r", New XElement(w + "rPr",
                New XElement(w + "rFonts", New XAttribute(w + "ascii", poSpan.FontFamily), New XAttribute(w + "hAnsi", poSpan.FontFamily)),
                If(poSpan.Bold, New XElement(w + "b"), Nothing), If(poSpan.Italic, New XElement(w + "i"), Nothing),
                If(poSpan.Underline, New XElement(w + "u", New XAttribute(w + "val", "single")), Nothing),
                New XElement(w + "color", New XAttribute(w + "val", (poSpan.ForeColor.ToArgb() And &HFFFFFF).ToString("X6"))),
                New XElement(w + "sz", New XAttribute(w + "val", CInt(poSpan.FontSize * 2)))),
                New XElement(w + "t", New XAttribute(XNamespace.Xml + "space", "preserve"), poSpan.DisplayText))
            If poSpan.FieldName Is Nothing Then Return loRun
            Return New XElement(w + "fldSimple", New XAttribute(w + "instr", " MERGEFIELD " & poSpan.FieldName & " \* MERGEFORMAT "), loRun)
        End Function
#End Region

#Region "Import"
        Public Function Import(paInput As Byte()) As RadDocument Implements IDocumentFormatProvider.Import
            Return Import(New MemoryStream(paInput))
        End Function

        Public Function Import(poInput As Stream) As RadDocument Implements IDocumentFormatProvider.Import
            Dim loBody As XElement
            Using loZip As New ZipArchive(poInput, ZipArchiveMode.Read, True)
                Using loStream As Stream = loZip.GetEntry("word/document.xml").Open()
                    loBody = XElement.Load(loStream).Element(w + "body")
                End Using
            End Using
            Dim loDocument As New RadDocument()
            Dim loSection As XElement = loBody.Element(w + "sectPr")
            Dim Twips As Func(Of XElement, String, Integer) = Function(e, n) CInt(e.Attribute(w + n).Value) \ C_Twips
            If loSection?.Element(w + "pgSz") IsNot Nothing Then loDocument.SectionDefaultPageSize = New Drawing.Size(Twips(loSection.Element(w + "pgSz"), "w"), Twips(loSection.Element(w + "pgSz"), "h"))
            Dim loMargin As XElement = loSection?.Element(w + "pgMar")
            If loMargin IsNot Nothing Then loDocument.SectionDefaultPageMargin = New Layout.Padding(Twips(loMargin, "left"), Twips(loMargin, "top"), Twips(loMargin, "right"), Twips(loMargin, "bottom"))
            ' Descendants takes every paragraph in the body, table cells included, so a table
            ' comes back as a flat run of paragraphs; Telerik's DOCX import keeps tables, images
            ' and styles, which this stub never reads.
            For Each loXmlParagraph As XElement In loBody.Descendants(w + "p")
                Dim loParagraph As New DocParagraph With {.PageBreakBefore = loXmlParagraph.Element(w + "pPr")?.Element(w + "pageBreakBefore") IsNot Nothing}
                Dim lcAlign As String = loXmlParagraph.Element(w + "pPr")?.Element(w + "jc")?.Attribute(w + "val")?.Value
                If lcAlign = "center" OrElse lcAlign = "right" Then loParagraph.Alignment = If(lcAlign = "center", HorizontalAlignment.Center, HorizontalAlignment.Right)
                loDocument.Paragraphs.Add(loParagraph)
                ' A complex field is begin - instruction - separate - shown result - end; a merge field's result is skipped.
                Dim lcInstruction As String = Nothing, llInResult As Boolean
                For Each loElement As XElement In loXmlParagraph.Descendants()
                    If loElement.Name = w + "fldSimple" Then
                        Dim lcField As String = MergeFieldName(loElement.Attribute(w + "instr")?.Value)
                        If lcField IsNot Nothing Then loParagraph.Spans.Add(ReadFormat(loElement.Descendants(w + "rPr").FirstOrDefault()).CloneWith("", lcField))
                    ElseIf loElement.Name = w + "fldChar" Then
                        Select Case loElement.Attribute(w + "fldCharType")?.Value
                            Case "begin" : lcInstruction = ""
                            Case "separate" : llInResult = MergeFieldName(lcInstruction) IsNot Nothing
                            Case "end"
                                Dim lcField As String = MergeFieldName(lcInstruction)
                                If lcField IsNot Nothing Then loParagraph.Spans.Add(ReadFormat(loElement.Parent.Element(w + "rPr")).CloneWith("", lcField))
                                lcInstruction = Nothing
                                llInResult = False
                        End Select
                    ElseIf loElement.Name = w + "instrText" AndAlso lcInstruction IsNot Nothing Then
                        lcInstruction &= loElement.Value
                    ElseIf (loElement.Name = w + "t" OrElse loElement.Name = w + "tab") AndAlso Not llInResult AndAlso
                           Not loElement.Ancestors(w + "fldSimple").Any(Function(f) MergeFieldName(f.Attribute(w + "instr")?.Value) IsNot Nothing) Then
                        loParagraph.Spans.AddRange(ReadFormat(loElement.Parent.Element(w + "rPr")).SplitFields(If(loElement.Name = w + "tab", vbTab, loElement.Value)))
                    ElseIf loElement.Name = w + "br" Then
                        If loParagraph.Spans.Count > 0 OrElse loElement.Attribute(w + "type")?.Value <> "page" Then
                            loParagraph = New DocParagraph With {.Alignment = loParagraph.Alignment}
                            loDocument.Paragraphs.Add(loParagraph)
                        End If
                        loParagraph.PageBreakBefore = loParagraph.PageBreakBefore OrElse loElement.Attribute(w + "type")?.Value = "page"
                    End If
                Next
            Next
            If loDocument.Paragraphs.Count = 0 Then loDocument.Paragraphs.Add(New DocParagraph())
            Return loDocument
        End Function

        ''' <summary>The field name of a MERGEFIELD instruction; Nothing for other fields.</summary>
        Private Shared Function MergeFieldName(pcInstruction As String) As String
            Dim loMatch As Match = Regex.Match(If(pcInstruction, ""), "^\s*MERGEFIELD\s+""?([^""\s\\]+)", RegexOptions.IgnoreCase)
            Return If(loMatch.Success, loMatch.Groups(1).Value, Nothing)
        End Function

        Private Shared Function ReadFormat(poProperties As XElement) As DocSpan
            Dim loSpan As New DocSpan()
            If poProperties Is Nothing Then Return loSpan
            Dim IsOn As Func(Of String, Boolean) = Function(n) poProperties.Element(w + n) IsNot Nothing AndAlso
                                                             Not {"0", "false", "none"}.Contains(If(poProperties.Element(w + n).Attribute(w + "val")?.Value, "1"))
            loSpan.Bold = IsOn("b")
            loSpan.Italic = IsOn("i")
            loSpan.Underline = IsOn("u")
            Dim lcFont As String = poProperties.Element(w + "rFonts")?.Attribute(w + "ascii")?.Value
            If lcFont IsNot Nothing Then loSpan.FontFamily = lcFont
            Dim lcSize As String = poProperties.Element(w + "sz")?.Attribute(w + "val")?.Value
            If lcSize IsNot Nothing Then loSpan.FontSize = CSng(Integer.Parse(lcSize) / 2)
            Dim lcColor As String = poProperties.Element(w + "color")?.Attribute(w + "val")?.Value
            If lcColor IsNot Nothing AndAlso lcColor <> "auto" Then loSpan.ForeColor = ColorTranslator.FromHtml("#" & lcColor)
            Return loSpan
        End Function
#End Region
    End Class

End Namespace
