' Stand-in for the cell editors of the grid of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI). An editor owns an element (EditorElement) that the grid puts into the
' edited cell; the element's hosted WinForms control takes the typing. The grid reads Value when the edit ends.
Imports System.Globalization

Namespace Telerik.WinControls.UI

    ''' <summary>When an edited check box commits its value.</summary>
    Public Enum EditMode
        OnValidate
        OnValueChange
    End Enum

    Public Interface IInputEditor
        Property Value As Object
        ReadOnly Property EditorElement As RadElement
        Sub Initialize(poOwner As Object, poValue As Object)
        Sub BeginEdit()
        Function EndEdit() As Boolean
        Function CancelEdit() As Boolean
        Event ValueChanged As EventHandler
    End Interface

    ''' <summary>
    ''' Base of the editors: creates its element on first use, knows the cell element it edits (OwnerElement),
    ''' reports value changes (ValueChanged) and sees the keys pressed in its control (OnKeyDown, OnKeyUp).
    ''' </summary>
    Public MustInherit Class BaseInputEditor
        Implements IInputEditor

        Private _EditorElement As RadElement
        Private _OwnerElement As RadElement

        Public Event ValueChanged As EventHandler Implements IInputEditor.ValueChanged

        Public ReadOnly Property EditorElement As RadElement Implements IInputEditor.EditorElement
            Get
                If _EditorElement Is Nothing Then _EditorElement = CreateEditorElement()
                Return _EditorElement
            End Get
        End Property

        ''' <summary>The cell element being edited.</summary>
        Public ReadOnly Property OwnerElement As RadElement
            Get
                Return _OwnerElement
            End Get
        End Property

        Friend Sub SetOwnerElement(poOwner As RadElement)
            _OwnerElement = poOwner
        End Sub

        ''' <summary>The column of the edited cell.</summary>
        Protected ReadOnly Property OwnerColumn As GridViewColumn
            Get
                Dim loCell As GridCellElement = TryCast(_OwnerElement, GridCellElement)
                Return If(loCell Is Nothing, Nothing, loCell.ColumnInfo)
            End Get
        End Property

        Protected MustOverride Function CreateEditorElement() As RadElement

        Public MustOverride Property Value As Object Implements IInputEditor.Value

        ''' <summary>Takes the cell, lets the editor take its settings from the column, then shows poValue.</summary>
        Public Overridable Sub Initialize(poOwner As Object, poValue As Object) Implements IInputEditor.Initialize
            _OwnerElement = TryCast(poOwner, RadElement)
            ApplyColumnSettings()
            Value = poValue
        End Sub

        Protected Overridable Sub ApplyColumnSettings()
        End Sub

        Public Overridable Sub BeginEdit() Implements IInputEditor.BeginEdit
        End Sub

        ''' <summary>Called by the grid as the edit ends, before it reads Value.</summary>
        Public Overridable Function EndEdit() As Boolean Implements IInputEditor.EndEdit
            Return True
        End Function

        Public Overridable Function CancelEdit() As Boolean Implements IInputEditor.CancelEdit
            Return True
        End Function

        Protected Sub OnValueChanged()
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A key went down in the editor's control (before the grid handles Enter, Tab, Escape).</summary>
        Public Overridable Sub OnKeyDown(e As KeyEventArgs)
        End Sub

        Protected Overridable Sub OnKeyUp(e As KeyEventArgs)
        End Sub

        Friend Sub DoKeyUp(e As KeyEventArgs)
            OnKeyUp(e)
        End Sub

        Protected Shared Function ValueText(poValue As Object) As String
            If poValue Is Nothing OrElse poValue Is DBNull.Value Then Return ""
            Return Convert.ToString(poValue, CultureInfo.CurrentCulture)
        End Function
    End Class

    Public MustInherit Class BaseGridEditor
        Inherits BaseInputEditor
    End Class

    ''' <summary>Edits a cell's text in a text box (the column's MaxLength applies).</summary>
    Public Class RadTextBoxEditor
        Inherits BaseInputEditor

        Protected Overrides Function CreateEditorElement() As RadElement
            Dim loElement As New RadTextBoxEditorElement()
            AddHandler loElement.TextBoxItem.TextChanged, Sub(s, e) OnValueChanged()
            Return loElement
        End Function

        Private ReadOnly Property TextElement As RadTextBoxEditorElement
            Get
                Return DirectCast(EditorElement, RadTextBoxEditorElement)
            End Get
        End Property

        Public Overrides Property Value As Object
            Get
                Return TextElement.TextBoxItem.Text
            End Get
            Set(value As Object)
                TextElement.TextBoxItem.Text = ValueText(value)
            End Set
        End Property

        Protected Overrides Sub ApplyColumnSettings()
            Dim loColumn As GridViewTextBoxColumn = TryCast(OwnerColumn, GridViewTextBoxColumn)
            If loColumn IsNot Nothing AndAlso loColumn.MaxLength > 0 Then TextElement.TextBoxItem.MaxLength = loColumn.MaxLength
        End Sub

        Public Overrides Sub BeginEdit()
            TextElement.TextBoxItem.SelectAll()
        End Sub
    End Class

    ''' <summary>
    ''' Edits a combo box column's value in a drop-down list over the column's DataSource. Value is the selected
    ''' item's ValueMember; in DropDown style with no item matching, the typed text.
    ''' </summary>
    Public Class RadDropDownListEditor
        Inherits BaseInputEditor

        Protected Overrides Function CreateEditorElement() As RadElement
            Dim loElement As New RadDropDownListEditorElement()
            AddHandler loElement.SelectedIndexChanged, Sub(s, e) OnValueChanged()
            Return loElement
        End Function

        Private ReadOnly Property ListElement As RadDropDownListElement
            Get
                Return DirectCast(EditorElement, RadDropDownListElement)
            End Get
        End Property

        Public Overrides Property Value As Object
            Get
                If ListElement.SelectedItem Is Nothing AndAlso ListElement.DropDownStyle = RadDropDownStyle.DropDown Then Return ListElement.EditableElementText
                Return ListElement.Value
            End Get
            Set(value As Object)
                ListElement.Value = value
                If ListElement.SelectedItem Is Nothing AndAlso ListElement.DropDownStyle = RadDropDownStyle.DropDown Then ListElement.EditableElementText = ValueText(value)
            End Set
        End Property

        Protected Overrides Sub ApplyColumnSettings()
            Dim loColumn As GridViewComboBoxColumn = TryCast(OwnerColumn, GridViewComboBoxColumn)
            If loColumn Is Nothing Then Return
            ListElement.DropDownStyle = loColumn.DropDownStyle
            ListElement.AutoCompleteMode = loColumn.AutoCompleteMode
            ListElement.DisplayMember = loColumn.DisplayMember
            ListElement.ValueMember = loColumn.ValueMember
            ListElement.DataSource = loColumn.DataSource
        End Sub
    End Class

    ''' <summary>The date editor's element: a date picker element.</summary>
    Public Class RadDateTimeEditorElement
        Inherits RadDateTimePickerElement
    End Class

    ''' <summary>Edits a date in the column's Format; an emptied text box gives no value.</summary>
    Public Class RadDateTimeEditor
        Inherits BaseInputEditor

        Protected Overrides Function CreateEditorElement() As RadElement
            Dim loElement As New RadDateTimeEditorElement()
            AddHandler loElement.ValueChanged, Sub(s, e) OnValueChanged()
            Return loElement
        End Function

        Private ReadOnly Property DateElement As RadDateTimeEditorElement
            Get
                Return DirectCast(EditorElement, RadDateTimeEditorElement)
            End Get
        End Property

        ''' <summary>The date the text box holds (typed but not yet taken included), Nothing without one.</summary>
        Public Overrides Property Value As Object
            Get
                Dim loTyped As Object = DateElement.TextBoxElement.Value
                If TypeOf loTyped Is Date Then Return loTyped
                If String.IsNullOrWhiteSpace(DateElement.TextBoxElement.TextBoxItem.Text) Then Return Nothing
                Return If(DateElement.Value.HasValue, CObj(DateElement.Value.Value), Nothing)
            End Get
            Set(value As Object)
                Dim loDate As Object = Nothing
                Try
                    loDate = ConvertValue(value, GetType(Date))
                Catch ex As FormatException
                End Try
                DateElement.Value = If(loDate Is Nothing, New Date?(), New Date?(CDate(loDate)))
            End Set
        End Property

        Protected Overrides Sub ApplyColumnSettings()
            Dim loColumn As GridViewDateTimeColumn = TryCast(OwnerColumn, GridViewDateTimeColumn)
            If loColumn Is Nothing Then Return
            DateElement.Format = loColumn.Format
            DateElement.CustomFormat = loColumn.CustomFormat
        End Sub
    End Class

    ''' <summary>Edits a check box cell: the grid toggles Value on a click; the cell draws the box.</summary>
    Public Class RadCheckBoxEditor
        Inherits BaseInputEditor

        Private _Value As Boolean

        Protected Overrides Function CreateEditorElement() As RadElement
            Return New LightVisualElement() With {.DrawFill = False}
        End Function

        Public Overrides Property Value As Object
            Get
                Return _Value
            End Get
            Set(value As Object)
                Dim llValue As Boolean = TypeOf value Is Boolean AndAlso CBool(value)
                If llValue = _Value Then Return
                _Value = llValue
                OnValueChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A text box with a browse button ("..."); the button calls OnBrowseButtonClick, which by default lets the
    ''' user pick a file and takes its name as the value.
    ''' </summary>
    Public Class RadBrowseEditorElement
        Inherits LightVisualElement

        Private _Panel As Panel
        Private _TextBox As TextBox
        Private _Button As Button

        Public Event ValueChanged As EventHandler

        Protected Overrides Sub CreateChildElements()
            _TextBox = New TextBox() With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.None}
            _Button = New Button() With {.Text = "...", .Dock = DockStyle.Right, .Width = 24, .TabStop = False}
            _Panel = New Panel() With {.BackColor = SystemColors.Window}
            _Panel.Controls.Add(_TextBox)
            _Panel.Controls.Add(_Button)
            AddHandler _TextBox.TextChanged, Sub(s, e) RaiseEvent ValueChanged(Me, EventArgs.Empty)
            AddHandler _Button.Click, Sub(s, e) OnBrowseButtonClick(EventArgs.Empty)
            Children.Add(New RadHostItem(_Panel))
        End Sub

        Public Property Value As String
            Get
                Return _TextBox.Text
            End Get
            Set(value As String)
                _TextBox.Text = If(value, "")
            End Set
        End Property

        ''' <summary>The text cannot be typed, only browsed for.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return _TextBox.ReadOnly
            End Get
            Set(value As Boolean)
                _TextBox.ReadOnly = value
            End Set
        End Property

        Protected Overridable Sub OnBrowseButtonClick(e As EventArgs)
            Using loDialog As New OpenFileDialog() With {.FileName = Value}
                If loDialog.ShowDialog() = DialogResult.OK Then Value = loDialog.FileName
            End Using
        End Sub

        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            _Panel.Dispose()
            MyBase.DisposeManagedResources()
        End Sub
    End Class

    ''' <summary>The browse editor's element; ShortcutsHandler is the grid being edited.</summary>
    Public Class GridBrowseEditorElement
        Inherits RadBrowseEditorElement

        Public Property ShortcutsHandler As Object
    End Class

    ''' <summary>Edits a browse column's text through a GridBrowseEditorElement.</summary>
    Public Class GridBrowseEditor
        Inherits BaseGridEditor

        Protected Overrides Function CreateEditorElement() As RadElement
            Return New GridBrowseEditorElement()
        End Function

        Public Overrides Property Value As Object
            Get
                Dim loElement As RadBrowseEditorElement = TryCast(EditorElement, RadBrowseEditorElement)
                Return If(loElement Is Nothing, Nothing, loElement.Value)
            End Get
            Set(value As Object)
                Dim loElement As RadBrowseEditorElement = TryCast(EditorElement, RadBrowseEditorElement)
                If loElement IsNot Nothing Then loElement.Value = ValueText(value)
            End Set
        End Property

        Protected Overrides Sub ApplyColumnSettings()
            Dim loElement As RadBrowseEditorElement = TryCast(EditorElement, RadBrowseEditorElement)
            If loElement Is Nothing Then Return
            RemoveHandler loElement.ValueChanged, AddressOf Element_ValueChanged
            AddHandler loElement.ValueChanged, AddressOf Element_ValueChanged
            Dim loGridElement As GridBrowseEditorElement = TryCast(loElement, GridBrowseEditorElement)
            Dim loCell As GridCellElement = TryCast(OwnerElement, GridCellElement)
            If loGridElement IsNot Nothing AndAlso loCell IsNot Nothing Then loGridElement.ShortcutsHandler = loCell.GridControl
        End Sub

        Private Sub Element_ValueChanged(sender As Object, e As EventArgs)
            OnValueChanged()
        End Sub
    End Class

    ''' <summary>Opens, ends and cancels the grid's editors; the sender of RadGridView.EditorRequired.</summary>
    Public Class GridViewEditManager
        Private ReadOnly _GridViewElement As RadGridViewElement

        Friend Sub New(poGridViewElement As RadGridViewElement)
            _GridViewElement = poGridViewElement
        End Sub

        Public ReadOnly Property GridViewElement As RadGridViewElement
            Get
                Return _GridViewElement
            End Get
        End Property
    End Class

    ''' <summary>The popup of a multi-column combo box: a grid of the choices (EditorControl).</summary>
    Public Class MultiColumnComboPopupForm
        Inherits Form

        Private ReadOnly _EditorControl As New RadGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            Controls.Add(_EditorControl)
        End Sub

        Public ReadOnly Property EditorControl As RadGridView
            Get
                Return _EditorControl
            End Get
        End Property
    End Class

End Namespace
