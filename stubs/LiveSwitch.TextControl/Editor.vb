' Stand-in for the LiveSwitch.TextControl HTML editor control: a WebBrowser (Controls(0)) in design mode under a
' ToolStrip (Controls(1)). Mono has no HTML engine for its WebBrowser, so there the browser is hidden and the
' HTML source is edited in a text box in its place. toDTOHtml / FromDTOHtml turn local images into cid: references and back.
Imports System.Text.RegularExpressions

''' <summary>
''' HTML text with the local image files it references as cid:FileId.
''' </summary>
Public Class DTOHtml
    Public Property HtmlText As String
    Public Property Images As New List(Of DTOImage)
End Class

Public Class DTOImage
    Public Property FileId As String
    Public Property FileSrc As String
End Class

''' <summary>
''' The HTML editor.
''' </summary>
Public Class Editor
    Inherits UserControl

#Region "Variable"
    Private Const C_ImageSrc As String = "(<img\b[^>]*?\bsrc\s*=\s*[""'])([^""']*)([""'])"
    Private ReadOnly _oBrowser As New WebBrowser With {.Dock = DockStyle.Fill}
    Private ReadOnly _oToolStrip As New ToolStrip With {.Dock = DockStyle.Top}
    Private ReadOnly _oSource As New TextBox With {.Multiline = True, .AcceptsReturn = True, .AcceptsTab = True, .ScrollBars = ScrollBars.Both}
    ''' <summary>
    ''' True where the WebBrowser has no HTML engine (Mono): the source text box is the editor.
    ''' </summary>
    Private ReadOnly _lSourceMode As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
#End Region

    Public Sub New()
        Controls.Add(_oBrowser)
        Controls.Add(_oToolStrip)
        Controls.Add(_oSource)
        _oSource.Visible = _lSourceMode
        _oBrowser.Visible = Not _lSourceMode
        _oToolStrip.Items.Add("Bold", Nothing, Sub() _Format("Bold", "<b>", "</b>"))
        _oToolStrip.Items.Add("Italic", Nothing, Sub() _Format("Italic", "<i>", "</i>"))
        _oToolStrip.Items.Add("Image...", Nothing, AddressOf _InsertImage)
        If Not _lSourceMode Then
            AddHandler _oBrowser.DocumentCompleted, Sub() _oBrowser.Document.DomDocument.designMode = "On"
            _oBrowser.DocumentText = "<html><body></body></html>"
        End If
    End Sub

#Region "Property"
    ''' <summary>
    ''' The browser's document (Nothing where the WebBrowser has no HTML engine).
    ''' </summary>
    Public ReadOnly Property Document As HtmlDocument
        Get
            Return _oBrowser.Document
        End Get
    End Property

    ''' <summary>
    ''' The body HTML being edited.
    ''' </summary>
    Public Property Html As String
        Get
            If _lSourceMode OrElse _oBrowser.Document?.Body Is Nothing Then Return _oSource.Text
            Return _oBrowser.Document.Body.InnerHtml
        End Get
        Set(value As String)
            _oSource.Text = value
            If Not _lSourceMode Then _oBrowser.DocumentText = "<html><body>" & value & "</body></html>"
        End Set
    End Property
#End Region

#Region "Method"
    ''' <summary>
    ''' The HTML with each local image (path or file: URI) replaced by cid:imgNN, and the list of those images.
    ''' </summary>
    Public Function toDTOHtml() As DTOHtml
        Dim loResult As New DTOHtml
        loResult.HtmlText = Regex.Replace(Html, C_ImageSrc,
            Function(poMatch As Match)
                Dim lcSrc As String = poMatch.Groups(2).Value
                If Regex.IsMatch(lcSrc, "^(cid|https?|data):", RegexOptions.IgnoreCase) Then Return poMatch.Value
                If lcSrc.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then lcSrc = New Uri(lcSrc).LocalPath
                Dim loImage As DTOImage = loResult.Images.FirstOrDefault(Function(x) x.FileSrc = lcSrc)
                If loImage Is Nothing Then
                    loImage = New DTOImage With {.FileId = "img" & loResult.Images.Count.ToString("00"), .FileSrc = lcSrc}
                    loResult.Images.Add(loImage)
                End If
                Return poMatch.Groups(1).Value & "cid:" & loImage.FileId & poMatch.Groups(3).Value
            End Function, RegexOptions.IgnoreCase)
        Return loResult
    End Function

    ''' <summary>
    ''' The HTML with each cid:FileId of poHtml.Images pointing at its file again, ready for Html.
    ''' </summary>
    Public Function FromDTOHtml(poHtml As DTOHtml) As String
        Dim lcHtml As String = If(poHtml.HtmlText, "")
        For Each loImage As DTOImage In poHtml.Images
            lcHtml = Regex.Replace(lcHtml, "cid:" & Regex.Escape(loImage.FileId) & "(?=[""'])",
                                   If(IO.Path.IsPathRooted(loImage.FileSrc), New Uri(loImage.FileSrc).AbsoluteUri, loImage.FileSrc).Replace("$", "$$"))
        Next
        Return lcHtml
    End Function

    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        MyBase.OnLayout(e)
        _oSource.SetBounds(0, _oToolStrip.Bottom, ClientSize.Width, Math.Max(0, ClientSize.Height - _oToolStrip.Bottom))
    End Sub

    Private Sub _Format(pcCommand As String, pcOpen As String, pcClose As String)
        If Not _lSourceMode Then
            _oBrowser.Document?.ExecCommand(pcCommand, False, Nothing)
        Else
            _oSource.SelectedText = pcOpen & _oSource.SelectedText & pcClose
        End If
    End Sub

    Private Sub _InsertImage()
        Using loDialog As New OpenFileDialog With {.Filter = "Images|*.png;*.jpg;*.jpeg;*.gif;*.bmp"}
            If loDialog.ShowDialog(Me) <> DialogResult.OK Then Return
            If Not _lSourceMode Then
                _oBrowser.Document?.ExecCommand("InsertImage", False, New Uri(loDialog.FileName).AbsoluteUri)
            Else
                _oSource.SelectedText = "<img src=""" & New Uri(loDialog.FileName).AbsoluteUri & """>"
            End If
        End Using
    End Sub
#End Region

End Class
