' The cell element that R_GridViewTextBoxMultilineColumn uses for data rows. It shows the value as
' top-left text inside a borderless scroll viewer, and its wrapping and measuring width follow the
' column.
Imports System.Drawing
Imports System.Windows.Forms
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI

Friend Class R_GridViewTextBoxMultilineEditor
    Inherits GridDataCellElement
    Private textElement As R_GridViewTextBoxMultilineElement
    Private scrollViewer As RadScrollViewer

    Public Sub New(ByVal column As GridViewColumn, ByVal row As GridRowElement)
        MyBase.New(column, row)
    End Sub


    Protected Overrides ReadOnly Property ThemeEffectiveType() As Type
        Get
            Return GetType(GridDataCellElement)
        End Get
    End Property

    Public Overrides Sub Initialize(ByVal column As GridViewColumn, ByVal row As GridRowElement)
        MyBase.Initialize(column, row)
        ' Relies on textElement having already been created by CreateChildElements.
        textElement.ColumnInfo = column
        textElement.TextWrap = column.WrapText
    End Sub

    Protected Overrides Sub CreateChildElements()
        MyBase.CreateChildElements()
        textElement = New R_GridViewTextBoxMultilineElement()
        textElement.TextAlignment = ContentAlignment.TopLeft
        scrollViewer = New RadScrollViewer(textElement)
        scrollViewer.ShowBorder = False
        scrollViewer.ShowFill = False
        Me.Children.Add(scrollViewer)
    End Sub

    Protected Overrides Sub SetContentCore(ByVal value As Object)
        ' Nothing and DBNull both show as empty text.
        If value IsNot Nothing AndAlso value IsNot DBNull.Value Then
            textElement.Text = value.ToString()
        Else
            textElement.Text = ""
        End If
    End Sub

    Protected Overrides Sub OnColumnPropertyChanged(e As RadPropertyChangedEventArgs)
        MyBase.OnColumnPropertyChanged(e)

        If e.Property Is GridViewColumn.WidthProperty Then
            ' A width change re-measures the cell, so the wrap width of the column width minus 40
            ' follows the new size.
            Me.InvalidateMeasure(True)
            Me.UpdateLayout()
        End If

        If e.Property Is GridViewColumn.WrapTextProperty Then
            textElement.TextWrap = CBool(e.NewValue)
        End If
    End Sub

End Class
