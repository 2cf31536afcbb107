' Holds custom grid elements: a list item with a bindable Checked flag, a cell that shows a
' checked-combo value as resolved text, browse editors whose button hands off to the owning
' R_RadGridView instead of opening a dialog, and a wrapping text element narrowed to its column.
' Option Compare Text makes the property-name comparison case-insensitive.
Option Compare Text
#Region "Using Area"
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Telerik.WinControls
Imports Telerik.WinControls.Primitives
Imports Telerik.WinControls.UI
#End Region

#Region "CheckedComboBox"

Public Class R_GridViewCheckedComboBoxDataItem
    Inherits RadListDataItem

    ''' <summary>
    ''' Registered as a RadProperty, so Checked is stored through GetValue and SetValue with a
    ''' default of False.
    ''' </summary>
    Public Shared ReadOnly CheckedProperty As RadProperty = _
        RadProperty.Register("Checked", GetType(Boolean), GetType(R_GridViewCheckedComboBoxDataItem), New RadElementPropertyMetadata(False))

    Public Property [Checked]() As Boolean
        Get
            Return CBool(GetValue(CheckedProperty))
        End Get
        Set(value As Boolean)
            SetValue(CheckedProperty, value)
        End Set
    End Property

    Protected Overrides Sub SetDataBoundItem(dataBinding As Boolean, value As Object)
        ' The old bound object is unhooked before rebinding and the new one is hooked after, so
        ' the item listens only to its current bound object; a bound object without
        ' INotifyPropertyChanged is not watched.
        Dim oldNotifier As INotifyPropertyChanged = TryCast(DataBoundItem, INotifyPropertyChanged)
        If oldNotifier IsNot Nothing Then
            RemoveHandler oldNotifier.PropertyChanged, AddressOf item_PropertyChanged
        End If
        MyBase.SetDataBoundItem(dataBinding, value)

        If TypeOf value Is ComponentModel.INotifyPropertyChanged Then
            Dim notifier As INotifyPropertyChanged = TryCast(value, INotifyPropertyChanged)
            AddHandler notifier.PropertyChanged, AddressOf item_PropertyChanged
        End If
    End Sub

    Private Sub item_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        ' A bound RadListDataItem gives its Selected flag to Checked; any other bound item its own
        ' Checked.
        If e.PropertyName = "Checked" Then
            [Checked] = If(TypeOf DataBoundItem Is RadListDataItem, (TryCast(DataBoundItem, RadListDataItem)).Selected, DataBoundItem.Checked)
        End If
    End Sub
End Class

Public Class R_GridViewCheckedComboBoxCellElement
    Inherits GridDataCellElement

    Public Sub New(ByVal column As GridViewColumn, ByVal row As GridRowElement)
        MyBase.New(column, row)
    End Sub

#Region "Overrides"
    ''' <summary>
    ''' Reports GridDataCellElement as its theme type, so the cell is styled like a standard data
    ''' cell.
    ''' </summary>
    Protected Overrides ReadOnly Property ThemeEffectiveType() As Type
        Get
            Return GetType(GridDataCellElement)
        End Get
    End Property

    Public Overrides Sub SetContent()
        ' The value must be an Object array of integer keys; anything else, including Nothing,
        ' shows empty text.
        Dim values As Object() = TryCast(Me.Value, Object())
        If values Is Nothing Then
            Me.Text = ""
        Else
            Dim resultText As String = ""
            Dim column As R_GridViewCheckedComboBoxColumn = TryCast(Me.ColumnInfo, R_GridViewCheckedComboBoxColumn)

            If column IsNot Nothing Then
                For Each item As Object In values
                    Dim integerValue As Integer = CInt(item)
                    ' UseGetLookupValue is switched on only for the duration of each lookup call.
                    column.UseGetLookupValue = True
                    Dim resolvedValue As Object = column.GetLookupValue(integerValue)
                    column.UseGetLookupValue = False

                    If resolvedValue IsNot Nothing Then
                        ' Each resolved name is followed by a separator, so keys 1 and 3 resolving
                        ' to A and C give A; C; with the trailing separator kept; keys that
                        ' resolve to Nothing are left out.
                        resultText += resolvedValue.ToString() + "; "
                    End If
                Next
            End If

            Me.Text = resultText
        End If

    End Sub
#End Region

End Class

#End Region

#Region "LookUp"
Friend Class R_GridViewLookUpEditorElement
    Inherits GridBrowseEditorElement

    Public Sub New()
    End Sub

    Protected Overrides ReadOnly Property ThemeEffectiveType() As Type
        Get
            Return GetType(RadBrowseEditorElement)
        End Get
    End Property

#Region "Override"
    Protected Overrides Sub OnBrowseButtonClick(e As EventArgs)
        ' The base click handler is not called, so no browse dialog opens; instead the grid is
        ' told to open the lookup form, and ShortcutsHandler must be an R_RadGridView or the cast
        ' throws.
        If ShortcutsHandler IsNot Nothing Then
            CType(ShortcutsHandler, R_RadGridView).R_OnBeforeOpenLookUpForm()
        End If
    End Sub
#End Region

End Class

Public Class R_GridViewPopUpEditorElement
    Inherits GridBrowseEditorElement

    Public Sub New()

    End Sub

    Protected Overrides ReadOnly Property ThemeEffectiveType() As Type
        Get
            Return GetType(RadBrowseEditorElement)
        End Get
    End Property

    Protected Overrides Sub OnBrowseButtonClick(e As EventArgs)
        If ShortcutsHandler IsNot Nothing Then
            CType(ShortcutsHandler, R_RadGridView).R_OnBeforeOpenPopUpForm()
        End If
    End Sub
End Class

#End Region

#Region "TextBoxMultiline"

Friend Class R_GridViewTextBoxMultilineElement
    Inherits LightVisualElement
    Private m_columnInfo As GridViewColumn

    Public Sub New()
    End Sub

    Public Property ColumnInfo() As GridViewColumn
        Get
            Return m_columnInfo
        End Get
        Set(value As GridViewColumn)
            m_columnInfo = value
        End Set
    End Property

    Protected Overrides Function MeasureOverride(availableSize As System.Drawing.SizeF) As System.Drawing.SizeF
        If m_columnInfo IsNot Nothing AndAlso m_columnInfo.WrapText Then
            ' When wrapping, the text is measured at most 40 pixels narrower than the column: a
            ' 200-wide column with 300 available measures at 160.
            availableSize.Width = Math.Min(CSng(m_columnInfo.Width - 40), availableSize.Width)
        End If

        Return MyBase.MeasureOverride(availableSize)
    End Function
End Class

#End Region
