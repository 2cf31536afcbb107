Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Imports Telerik.WinControls.RichTextEditor
Imports Telerik.WinControls.RichTextEditor.UI
Imports Telerik.WinForms.Documents

Public Class R_MiniToolBarBase
    Protected _RadRichTextBox As Telerik.WinForms.RichTextEditor.RadRichTextBox

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns a boolean indicating if the popup is open.
    ''' </summary>
    Public ReadOnly Property IsPopupOpen() As Boolean
        Get
            Return Me.Visible
        End Get
    End Property

    ''' <summary>
    ''' Shows the mini toolbar using a specific location point.
    ''' </summary>
    Protected Sub ShowPopup(ByVal location As Telerik.WinControls.RichTextEditor.UI.Point, ByVal radRichTextBox As Telerik.WinForms.RichTextEditor.RadRichTextBox)

        ' Owning the toolbar by the editor's form keeps it above that form and lets it minimize
        ' and close with it.
        Me.Owner = CType(radRichTextBox.ElementTree, RadElementTree).Control.FindForm
        _RadRichTextBox = radRichTextBox
        ' StartPosition is Manual, so Show keeps this location.
        Me.Location = location
        Me.Show()
    End Sub

    ''' <summary>
    ''' Hides the popup.
    ''' </summary>
    Protected Sub HidePopup()
        ' This reads _RadRichTextBox, which only ShowPopup assigns, so it assumes the form was
        ' opened through ShowPopup.
        If (Me.IsPopupOpen) Then
            Me.Hide()

            '  entah dari mana, kadang tahu tahu ContextMenu nya muncul walaupun form miniToolbar sudah di hide
            '  makanya yg ini kita hide manual
            If _RadRichTextBox.IsContextMenuEnabled AndAlso _RadRichTextBox.ContextMenu IsNot Nothing Then
                _RadRichTextBox.ContextMenu.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set Opacity the popup.
    ''' </summary>
    Public Sub SetOpacity(ByVal opacity As Double)
        ' Form opacity runs from 0.0 (fully transparent) to 1.0 (opaque).
        Me.Opacity = opacity
    End Sub

End Class
