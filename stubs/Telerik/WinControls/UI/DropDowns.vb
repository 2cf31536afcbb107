' Stand-in for the list items and drop-down lists of the third-party WinForms UI library that R_FrontEnd is built
' on (namespaces Telerik.WinControls.UI and .UI.Data): a text box element with an arrow button whose popup is a
' WinForms ListBox (CheckedListBox for the checked list), items bound to a data source or added by hand.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Telerik.WinControls.Enumerations
Imports Telerik.WinControls.Layouts
Imports Telerik.WinControls.UI.Data

Namespace Telerik.WinControls.UI.Data

    ''' <summary>Data of a change of the current position (selected index).</summary>
    Public Class PositionChangedEventArgs
        Inherits EventArgs

        Public Sub New(piPosition As Integer)
            Position = piPosition
        End Sub

        Public ReadOnly Property Position As Integer
    End Class

    Public Delegate Sub PositionChangedEventHandler(sender As Object, e As PositionChangedEventArgs)

End Namespace

Namespace Telerik.WinControls.UI

#Region "Items"
    ''' <summary>
    ''' An item of a list. Bound items take Text and Value from the owner's DisplayMember and ValueMember; an
    ''' unbound item's Value is the value set, else its Text.
    ''' </summary>
    Public Class RadListDataItem
        Inherits LightVisualElement

        Private _Value As Object
        Private _HasValue As Boolean
        Private _DataBoundItem As Object
        Private _Selected As Boolean

        ''' <summary>The list element the item belongs to.</summary>
        Public Property Owner As RadDropDownListElement

        Public ReadOnly Property DataBoundItem As Object
            Get
                Return _DataBoundItem
            End Get
        End Property

        Public Property Value As Object
            Get
                If _HasValue Then Return _Value
                If _DataBoundItem IsNot Nothing Then Return RadDropDownListElement.GetMemberValue(_DataBoundItem, If(Owner Is Nothing, Nothing, Owner.ValueMember))
                Return Text
            End Get
            Set(value As Object)
                _Value = value
                _HasValue = True
            End Set
        End Property

        ''' <summary>Stores the data object; when binding, the text is read through the owner's DisplayMember.</summary>
        Protected Overridable Sub SetDataBoundItem(dataBinding As Boolean, value As Object)
            _DataBoundItem = value
            If dataBinding AndAlso Owner IsNot Nothing Then Text = Owner.GetItemText(value)
        End Sub

        Friend Sub Bind(poOwner As RadDropDownListElement, poDataItem As Object)
            Owner = poOwner
            SetDataBoundItem(True, poDataItem)
        End Sub

        ''' <summary>True for the owner's selected item; setting True selects the item in its owner.</summary>
        Public Property Selected As Boolean
            Get
                Return _Selected
            End Get
            Set(value As Boolean)
                If Owner IsNot Nothing AndAlso Owner.Items.Contains(Me) Then
                    If value Then
                        Owner.SelectedItem = Me
                    ElseIf Owner.SelectedItem Is Me Then
                        Owner.SelectedItem = Nothing
                    End If
                End If
                _Selected = value
            End Set
        End Property

        Friend Sub SetSelectedFlag(plSelected As Boolean)
            _Selected = plSelected
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>An item that may carry a description besides its text.</summary>
    Public Class DescriptionTextListDataItem
        Inherits RadListDataItem
    End Class

    ''' <summary>An item of a checked list; changing Checked goes through the owner's ItemCheckedChanging.</summary>
    Public Class RadCheckedListDataItem
        Inherits RadListDataItem

        Private _Checked As Boolean

        Public Property Checked As Boolean
            Get
                Return _Checked
            End Get
            Set(value As Boolean)
                If value = _Checked Then Return
                Dim loOwner As RadCheckedDropDownListElement = TryCast(Owner, RadCheckedDropDownListElement)
                If loOwner IsNot Nothing AndAlso Not loOwner.OnItemCheckedChanging(Me) Then Return
                _Checked = value
                If loOwner IsNot Nothing Then loOwner.OnItemCheckedChanged(Me)
            End Set
        End Property
    End Class

    ''' <summary>Data of a checked item about to change; Cancel keeps its state.</summary>
    Public Class RadCheckedListDataItemCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(poItem As RadCheckedListDataItem)
            Item = poItem
        End Sub

        Public ReadOnly Property Item As RadCheckedListDataItem
    End Class

    Public Delegate Sub RadCheckedListDataItemCancelEventHandler(sender As Object, e As RadCheckedListDataItemCancelEventArgs)

    ''' <summary>The items of a list element; every change tells the element.</summary>
    Public Class RadListDataItemCollection
        Inherits Collection(Of RadListDataItem)

        Private ReadOnly _Owner As RadDropDownListElement

        Public Sub New(poOwner As RadDropDownListElement)
            _Owner = poOwner
        End Sub

        ''' <summary>Adds an item of the owner's item type with this text.</summary>
        Public Overloads Function Add(pcText As String) As RadListDataItem
            Dim loItem As RadListDataItem = _Owner.CreateItem()
            loItem.Text = pcText
            Add(loItem)
            Return loItem
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As RadListDataItem)
            item.Owner = _Owner
            MyBase.InsertItem(index, item)
            _Owner.OnItemsChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As RadListDataItem)
            item.Owner = _Owner
            MyBase.SetItem(index, item)
            _Owner.OnItemsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _Owner.OnItemsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _Owner.OnItemsChanged()
        End Sub
    End Class

    Public Class RadCheckedListDataItemCollection
        Inherits RadListDataItemCollection

        Public Sub New(poOwner As RadDropDownListElement)
            MyBase.New(poOwner)
        End Sub

        Public Overloads Function Add(pcText As String, plChecked As Boolean) As RadCheckedListDataItem
            Dim loItem As RadCheckedListDataItem = DirectCast(Add(pcText), RadCheckedListDataItem)
            loItem.Checked = plChecked
            Return loItem
        End Function
    End Class

    ''' <summary>The list part of a list element: its items and the selected ones.</summary>
    Public Class RadListElement
        Inherits LightVisualElement

        Private ReadOnly _Owner As RadDropDownListElement

        Friend Sub New(poOwner As RadDropDownListElement)
            _Owner = poOwner
        End Sub

        Public ReadOnly Property Items As RadListDataItemCollection
            Get
                Return _Owner.Items
            End Get
        End Property

        Public ReadOnly Property SelectedItems As ReadOnlyCollection(Of RadListDataItem)
            Get
                Return Items.Where(Function(i) i.Selected).ToList().AsReadOnly()
            End Get
        End Property
    End Class

    ''' <summary>LimitToList: text typed in a DropDown list must be one of the items when the box is left.</summary>
    Public Class AutoCompleteAppendHelper
        Public Property LimitToList As Boolean
    End Class
#End Region

#Region "Popup"
    ''' <summary>The list popup of a drop-down list: a ListBox, or a CheckedListBox for the checked list.</summary>
    Friend Class DropDownPopupForm
        Inherits RadPopupControlBase

        Private ReadOnly _Owner As RadDropDownListElement
        Private ReadOnly _List As ListBox
        Private _Filling As Boolean

        Public Sub New(poOwner As RadDropDownListElement)
            _Owner = poOwner
            Dim loChecked As CheckedListBox = If(TypeOf poOwner Is RadCheckedDropDownListElement, New CheckedListBox() With {.CheckOnClick = True}, Nothing)
            _List = If(loChecked, New ListBox())
            _List.BorderStyle = BorderStyle.FixedSingle
            _List.IntegralHeight = False
            _List.Dock = DockStyle.Fill
            Controls.Add(_List)
            If loChecked IsNot Nothing Then
                AddHandler loChecked.ItemCheck, AddressOf List_ItemCheck
            Else
                AddHandler _List.MouseClick, Sub(s, e) Commit()
            End If
            AddHandler _List.KeyDown, AddressOf List_KeyDown
        End Sub

        ''' <summary>Shows the owner's items and its selection (and checks).</summary>
        Public Sub Fill()
            _Filling = True
            _List.Font = _Owner.Font
            _List.Items.Clear()
            For Each loItem As RadListDataItem In _Owner.Items
                _List.Items.Add(loItem.Text)
                Dim loChecked As RadCheckedListDataItem = TryCast(loItem, RadCheckedListDataItem)
                If loChecked IsNot Nothing Then DirectCast(_List, CheckedListBox).SetItemChecked(_List.Items.Count - 1, loChecked.Checked)
            Next
            _List.SelectedIndex = Math.Min(_Owner.SelectedIndex, _List.Items.Count - 1)
            _Filling = False
        End Sub

        Public ReadOnly Property ItemHeight As Integer
            Get
                Return _List.ItemHeight
            End Get
        End Property

        Private Sub Commit()
            If _List.SelectedIndex >= 0 Then _Owner.SelectedIndex = _List.SelectedIndex
            ClosePopup(RadPopupCloseReason.Mouse)
        End Sub

        Private Sub List_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                Commit()
                e.Handled = True
            End If
        End Sub

        Private Sub List_ItemCheck(sender As Object, e As ItemCheckEventArgs)
            If _Filling Then Return
            Dim loItem As RadCheckedListDataItem = TryCast(_Owner.Items(e.Index), RadCheckedListDataItem)
            If loItem Is Nothing Then Return
            loItem.Checked = (e.NewValue = CheckState.Checked)
            e.NewValue = If(loItem.Checked, CheckState.Checked, CheckState.Unchecked)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' A drop-down list: a text box (TextBox) and an arrow button; the arrow, Alt+Down or F4 (and a click on the
    ''' text in DropDownList style) open the item list. Up/Down select the previous/next item. In DropDown style the
    ''' text may be typed: an item whose text equals it becomes selected, AutoCompleteMode Append completes it from
    ''' the first item starting with it, and AutoCompleteAppend.LimitToList puts the selected item's text back
    ''' when the box is left with other text. In DropDownList style a typed letter selects the next item starting
    ''' with it. Text is the edited text.
    ''' </summary>
    Public Class RadDropDownListElement
        Inherits LightVisualElement

        Private _TextBox As RadTextBoxElement
        Private _ArrowButton As RadButtonElement
        Private _Items As RadListDataItemCollection
        Private _ListElement As RadListElement
        Private _SelectedItem As RadListDataItem
        Private _DropDownStyle As RadDropDownStyle
        Private _DataSource As Object
        Private _DisplayMember As String
        Private _ValueMember As String
        Private _Popup As DropDownPopupForm
        Private _SettingText As Boolean
        Private _KeepText As Boolean
        Private _Typed As Boolean

        Public Event SelectedIndexChanged As PositionChangedEventHandler

        Protected Overrides Sub CreateChildElements()
            _Items = CreateItemCollection()
            _ListElement = New RadListElement(Me)
            _TextBox = New RadTextBoxElement()
            _TextBox.BindProperty(TextProperty, Me, TextProperty, PropertyBindingOptions.TwoWay)
            _ArrowButton = New RadButtonElement() With {.Text = "▼", .MinSize = New Size(17, 0)}
            _ArrowButton.Font = New Font(SystemFonts.DefaultFont.FontFamily, 6)
            Dim loPanel As New DockLayoutPanel()
            DockLayoutPanel.SetDock(_ArrowButton, Layouts.Dock.Right)
            loPanel.Children.Add(_ArrowButton)
            loPanel.Children.Add(_TextBox)
            Children.Add(loPanel)
            Dim loItem As RadTextBoxItem = _TextBox.TextBoxItem
            AddHandler _ArrowButton.Click, Sub(s, e) TogglePopup()
            AddHandler loItem.TextChanged, AddressOf TextBox_TextChanged
            AddHandler loItem.KeyDown, AddressOf TextBox_KeyDown
            AddHandler loItem.KeyPress, AddressOf TextBox_KeyPress
            AddHandler loItem.LostFocus, AddressOf TextBox_LostFocus
            AddHandler loItem.TextBoxControl.MouseDown, Sub(s, e) If _DropDownStyle = RadDropDownStyle.DropDownList Then TogglePopup()
        End Sub

        Protected Overridable Function CreateItemCollection() As RadListDataItemCollection
            Return New RadListDataItemCollection(Me)
        End Function

        ''' <summary>Creates an item of the type the list holds (for Items.Add(text) and data binding).</summary>
        Public Overridable Function CreateItem() As RadListDataItem
            Return New RadListDataItem()
        End Function

#Region "Parts"
        Public ReadOnly Property TextBox As RadTextBoxElement
            Get
                Return _TextBox
            End Get
        End Property

        Public ReadOnly Property ListElement As RadListElement
            Get
                Return _ListElement
            End Get
        End Property

        Public ReadOnly Property Items As RadListDataItemCollection
            Get
                Return _Items
            End Get
        End Property

        Public Property DropDownStyle As RadDropDownStyle
            Get
                Return _DropDownStyle
            End Get
            Set(value As RadDropDownStyle)
                _DropDownStyle = value
                _TextBox.TextBoxItem.ReadOnly = (value = RadDropDownStyle.DropDownList)
                _TextBox.TextBoxItem.TextBoxControl.BackColor = _TextBox.Fill.BackColor
            End Set
        End Property

        Public Property AutoCompleteMode As AutoCompleteMode
        Public Property AutoCompleteAppend As AutoCompleteAppendHelper = New AutoCompleteAppendHelper()

        ''' <summary>The text in the edit box.</summary>
        Public Property EditableElementText As String
            Get
                Return _TextBox.TextBoxItem.Text
            End Get
            Set(value As String)
                SetEditorText(value)
            End Set
        End Property

        Protected Sub SetEditorText(pcText As String)
            _SettingText = True
            _TextBox.TextBoxItem.Text = pcText
            _SettingText = False
        End Sub

        Public Property MaxLength As Integer
            Get
                Return _TextBox.TextBoxItem.MaxLength
            End Get
            Set(value As Integer)
                _TextBox.TextBoxItem.MaxLength = value
            End Set
        End Property

        ''' <summary>Rows shown by the popup before it scrolls (8 when 0).</summary>
        Public Property MaxDropDownItems As Integer
        ''' <summary>
        ''' Setting ItemHeight changes nothing in this stub, because the popup's row height comes
        ''' from the ListBox's own ItemHeight. In Telerik, ItemHeight sets the height of the items
        ''' in the drop-down list.
        ''' </summary>
        Public Property ItemHeight As Integer = 18

        ' Kept as set; they do not change what the list does here.
        Public Property AutoCompleteSuggest As Object
        Public Property AutoCompleteDataSource As Object
        Public Property DataMember As String
        Public Property DefaultValue As Object
        Public Property DropDownAnimationEasing As RadEasingType
        Public Property DropDownAnimationEnabled As Boolean
        Public Property EditorElement As RadElement
        Public Property EditorManager As Object
        Public Property Filter As Predicate(Of RadListDataItem)
        Public Property FilterExpression As String
        Public Property Focusable As Boolean = True
        Public Property FormatString As String
        Public Property FormattingEnabled As Boolean
        Public Property MaxValue As Object
        Public Property MinValue As Object
        Public Property NullValue As Object
        Public Property OwnerOffset As Integer
        Public Property ShowImageInEditorArea As Boolean
        Public Property SortStyle As SortStyle

        ''' <summary>The text box and arrow paint themselves.</summary>
        Protected Overrides Sub PaintElement(g As Graphics)
        End Sub
#End Region

#Region "Data binding"
        ''' <summary>A list (or IListSource, e.g. a BindingSource or DataTable) whose rows become the items.</summary>
        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                Dim loOld As IBindingList = TryCast(_DataSource, IBindingList)
                If loOld IsNot Nothing Then RemoveHandler loOld.ListChanged, AddressOf DataSource_ListChanged
                _DataSource = value
                Dim loNew As IBindingList = TryCast(value, IBindingList)
                If loNew IsNot Nothing Then AddHandler loNew.ListChanged, AddressOf DataSource_ListChanged
                Rebind()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return _DisplayMember
            End Get
            Set(value As String)
                _DisplayMember = value
                If _DataSource IsNot Nothing Then Rebind()
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return _ValueMember
            End Get
            Set(value As String)
                _ValueMember = value
                If _DataSource IsNot Nothing Then Rebind()
            End Set
        End Property

        Private Sub DataSource_ListChanged(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType <> ListChangedType.ItemChanged Then Rebind()
        End Sub

        ''' <summary>Makes one item per data row and selects the first (the binding source's current one).</summary>
        Private Sub Rebind()
            Dim loList As IEnumerable = TryCast(_DataSource, IEnumerable)
            Dim loSource As IListSource = TryCast(_DataSource, IListSource)
            If loList Is Nothing AndAlso loSource IsNot Nothing Then loList = loSource.GetList()
            Items.Clear()
            If loList Is Nothing Then Return
            For Each loRow As Object In loList
                Dim loItem As RadListDataItem = CreateItem()
                loItem.Bind(Me, loRow)
                Items.Add(loItem)
            Next
            Dim loBindingSource As BindingSource = TryCast(_DataSource, BindingSource)
            SelectedIndex = If(Items.Count = 0, -1, If(loBindingSource Is Nothing, 0, Math.Max(0, loBindingSource.Position)))
        End Sub

        Friend Shared Function GetMemberValue(poItem As Object, pcMember As String) As Object
            If poItem Is Nothing OrElse String.IsNullOrEmpty(pcMember) Then Return poItem
            Dim loProperty As PropertyDescriptor = TypeDescriptor.GetProperties(poItem).Find(pcMember, True)
            Return If(loProperty Is Nothing, poItem, loProperty.GetValue(poItem))
        End Function

        Friend Function GetItemText(poItem As Object) As String
            Return Convert.ToString(GetMemberValue(poItem, _DisplayMember))
        End Function
#End Region

#Region "Selection"
        Public Property SelectedIndex As Integer
            Get
                Return If(_SelectedItem Is Nothing, -1, _Items.IndexOf(_SelectedItem))
            End Get
            Set(value As Integer)
                SelectedItem = If(value >= 0 AndAlso value < _Items.Count, _Items(value), Nothing)
            End Set
        End Property

        ''' <summary>Selecting shows the item's text and raises SelectedIndexChanged.</summary>
        Public Property SelectedItem As RadListDataItem
            Get
                Return _SelectedItem
            End Get
            Set(value As RadListDataItem)
                If value IsNot Nothing AndAlso Not _Items.Contains(value) Then value = Nothing
                If value Is _SelectedItem Then Return
                If _SelectedItem IsNot Nothing Then _SelectedItem.SetSelectedFlag(False)
                _SelectedItem = value
                If value IsNot Nothing Then value.SetSelectedFlag(True)
                If Not _KeepText Then ShowSelection()
                Dim loBindingSource As BindingSource = TryCast(_DataSource, BindingSource)
                If loBindingSource IsNot Nothing AndAlso SelectedIndex >= 0 AndAlso SelectedIndex < loBindingSource.Count Then loBindingSource.Position = SelectedIndex
                RaiseEvent SelectedIndexChanged(Me, New PositionChangedEventArgs(SelectedIndex))
            End Set
        End Property

        ''' <summary>Puts the selected item's text into the edit box.</summary>
        Protected Overridable Sub ShowSelection()
            SetEditorText(If(_SelectedItem Is Nothing, "", _SelectedItem.Text))
        End Sub

        Public Property SelectedValue As Object
            Get
                Return If(_SelectedItem Is Nothing, Nothing, _SelectedItem.Value)
            End Get
            Set(value As Object)
                SelectedItem = _Items.FirstOrDefault(Function(i) Object.Equals(i.Value, value))
            End Set
        End Property

        ''' <summary>The selected value; setting selects the item with that value.</summary>
        Public Property Value As Object
            Get
                Return SelectedValue
            End Get
            Set(value As Object)
                SelectedValue = value
            End Set
        End Property

        ''' <summary>Drops a selection whose item left the list and refreshes an open popup.</summary>
        Friend Sub OnItemsChanged()
            If _SelectedItem IsNot Nothing AndAlso Not _Items.Contains(_SelectedItem) Then SelectedItem = Nothing
            If _Popup IsNot Nothing AndAlso _Popup.Visible Then _Popup.Fill()
        End Sub

        Private Function FindItem(pcText As String, plPrefix As Boolean, Optional piStart As Integer = 0) As Integer
            If String.IsNullOrEmpty(pcText) Then Return -1
            For liOffset As Integer = 0 To _Items.Count - 1
                Dim liIndex As Integer = (piStart + liOffset) Mod _Items.Count
                Dim lcItem As String = If(_Items(liIndex).Text, "")
                If If(plPrefix, lcItem.StartsWith(pcText, StringComparison.CurrentCultureIgnoreCase),
                      String.Equals(lcItem, pcText, StringComparison.CurrentCultureIgnoreCase)) Then Return liIndex
            Next
            Return -1
        End Function
#End Region

#Region "Popup"
        Private ReadOnly Property IsPopupOpen As Boolean
            Get
                Return _Popup IsNot Nothing AndAlso _Popup.Visible
            End Get
        End Property

        ''' <summary>Opens the list under the element (as wide as it).</summary>
        Public Overridable Sub ShowPopup()
            If ElementTree Is Nothing OrElse IsPopupOpen OrElse (_Popup IsNot Nothing AndAlso _Popup.ClosedByPressJustNow) Then Return
            If _Popup Is Nothing Then _Popup = New DropDownPopupForm(Me)
            _Popup.Fill()
            Dim liRows As Integer = Math.Max(1, Math.Min(_Items.Count, If(MaxDropDownItems > 0, MaxDropDownItems, 8)))
            _Popup.Size = New Size(Math.Max(Bounds.Width, 40), liRows * _Popup.ItemHeight + 4)
            Dim loControl As Control = ElementTree.Control
            _Popup.ShowPopup(loControl, loControl.PointToScreen(New Point(Bounds.Left, Bounds.Bottom)))
        End Sub

        Public Sub ClosePopup()
            If _Popup IsNot Nothing Then _Popup.ClosePopup(RadPopupCloseReason.CloseCalled)
        End Sub

        Private Sub TogglePopup()
            If IsPopupOpen Then ClosePopup() Else ShowPopup()
        End Sub

        Protected Overrides Sub DisposeManagedResources()
            If _Popup IsNot Nothing Then _Popup.Dispose()
            Dim loList As IBindingList = TryCast(_DataSource, IBindingList)
            If loList IsNot Nothing Then RemoveHandler loList.ListChanged, AddressOf DataSource_ListChanged
            MyBase.DisposeManagedResources()
        End Sub
#End Region

#Region "Typing"
        Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)
            If _SettingText Then Return
            Dim lcText As String = _TextBox.TextBoxItem.Text
            Dim liMatch As Integer = FindItem(lcText, False)
            If _Typed AndAlso (AutoCompleteMode = AutoCompleteMode.Append OrElse AutoCompleteMode = AutoCompleteMode.SuggestAppend) Then
                Dim liPrefix As Integer = FindItem(lcText, True)
                If liPrefix >= 0 AndAlso liMatch < 0 Then
                    Dim loBox As HostedTextBoxBase = _TextBox.TextBoxItem.TextBoxControl
                    SetEditorText(lcText & _Items(liPrefix).Text.Substring(lcText.Length))
                    loBox.Select(lcText.Length, loBox.TextLength - lcText.Length)
                    liMatch = liPrefix
                End If
            End If
            _Typed = False
            If liMatch >= 0 AndAlso liMatch <> SelectedIndex Then
                _KeepText = True
                SelectedIndex = liMatch
                _KeepText = False
            End If
        End Sub

        Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
            If Char.IsControl(e.KeyChar) Then Return
            If _DropDownStyle = RadDropDownStyle.DropDownList Then
                Dim liIndex As Integer = FindItem(e.KeyChar.ToString(), True, SelectedIndex + 1)
                If liIndex >= 0 Then SelectedIndex = liIndex
                e.Handled = True
            Else
                _Typed = True
            End If
        End Sub

        Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs)
            If (e.KeyCode = Keys.Down AndAlso e.Alt) OrElse e.KeyCode = Keys.F4 Then
                ShowPopup()
            ElseIf e.KeyCode = Keys.Down AndAlso SelectedIndex < _Items.Count - 1 Then
                SelectedIndex += 1
            ElseIf e.KeyCode = Keys.Up AndAlso SelectedIndex > 0 Then
                SelectedIndex -= 1
            Else
                Return
            End If
            e.Handled = True
        End Sub

        Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)
            If _DropDownStyle <> RadDropDownStyle.DropDown OrElse AutoCompleteAppend Is Nothing OrElse Not AutoCompleteAppend.LimitToList OrElse IsPopupOpen Then Return
            If FindItem(EditableElementText, False) < 0 Then ShowSelection()
        End Sub
#End Region
    End Class

    ''' <summary>A drop-down list element used as an in-place editor.</summary>
    Public Class RadDropDownListEditorElement
        Inherits RadDropDownListElement
    End Class

    ''' <summary>
    ''' A drop-down list of check boxes. The edit box shows the checked items' texts, each followed by ";", except
    ''' between BeginUpdate and EndUpdate.
    ''' </summary>
    Public Class RadCheckedDropDownListElement
        Inherits RadDropDownListElement

        Private _UpdateCount As Integer

        Public Event ItemCheckedChanging As RadCheckedListDataItemCancelEventHandler

        Protected Overrides Function CreateItemCollection() As RadListDataItemCollection
            Return New RadCheckedListDataItemCollection(Me)
        End Function

        Public Overrides Function CreateItem() As RadListDataItem
            Return New RadCheckedListDataItem()
        End Function

        Public Shadows ReadOnly Property Items As RadCheckedListDataItemCollection
            Get
                Return DirectCast(MyBase.Items, RadCheckedListDataItemCollection)
            End Get
        End Property

        Public ReadOnly Property CheckedItems As ReadOnlyCollection(Of RadCheckedListDataItem)
            Get
                Return Items.OfType(Of RadCheckedListDataItem)().Where(Function(i) i.Checked).ToList().AsReadOnly()
            End Get
        End Property

        Public Sub BeginUpdate()
            _UpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            If _UpdateCount > 0 Then _UpdateCount -= 1
        End Sub

        Protected Overrides Sub ShowSelection()
            If _UpdateCount = 0 Then SetEditorText(String.Concat(CheckedItems.Select(Function(i) i.Text & ";")))
        End Sub

        ''' <summary>Returns False when a handler cancelled the change.</summary>
        Friend Function OnItemCheckedChanging(poItem As RadCheckedListDataItem) As Boolean
            Dim loArgs As New RadCheckedListDataItemCancelEventArgs(poItem)
            RaiseEvent ItemCheckedChanging(Me, loArgs)
            Return Not loArgs.Cancel
        End Function

        Friend Sub OnItemCheckedChanged(poItem As RadCheckedListDataItem)
            ShowSelection()
        End Sub
    End Class

    ''' <summary>Base of the list controls.</summary>
    Public Class RadListControl
        Inherits RadControl
    End Class

    ''' <summary>A control that shows a RadDropDownListElement; its members act on that element.</summary>
    Public Class RadDropDownList
        Inherits RadEditorControl

        Private ReadOnly _Element As RadDropDownListElement

        Public Event SelectedIndexChanged As PositionChangedEventHandler

        Public Sub New()
            _Element = CreateDropDownListElement()
            RootElement.Children.Add(_Element)
            AddHandler _Element.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(Me, e)
            AddHandler _Element.TextBox.TextBoxItem.TextChanged, Sub(s, e) OnTextChanged(e)
        End Sub

        Protected Overridable Function CreateDropDownListElement() As RadDropDownListElement
            Return New RadDropDownListElement()
        End Function

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(125, 20)
            End Get
        End Property

        Public ReadOnly Property DropDownListElement As RadDropDownListElement
            Get
                Return _Element
            End Get
        End Property

        Public ReadOnly Property Items As RadListDataItemCollection
            Get
                Return _Element.Items
            End Get
        End Property

        Public Overrides Property Text As String
            Get
                Return _Element.EditableElementText
            End Get
            Set(value As String)
                _Element.EditableElementText = value
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _Element.DataSource
            End Get
            Set(value As Object)
                _Element.DataSource = value
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return _Element.DisplayMember
            End Get
            Set(value As String)
                _Element.DisplayMember = value
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return _Element.ValueMember
            End Get
            Set(value As String)
                _Element.ValueMember = value
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _Element.SelectedIndex
            End Get
            Set(value As Integer)
                _Element.SelectedIndex = value
            End Set
        End Property

        Public Property SelectedValue As Object
            Get
                Return _Element.SelectedValue
            End Get
            Set(value As Object)
                _Element.SelectedValue = value
            End Set
        End Property

        Public Property DropDownStyle As RadDropDownStyle
            Get
                Return _Element.DropDownStyle
            End Get
            Set(value As RadDropDownStyle)
                _Element.DropDownStyle = value
            End Set
        End Property

        Public Property AutoCompleteMode As AutoCompleteMode
            Get
                Return _Element.AutoCompleteMode
            End Get
            Set(value As AutoCompleteMode)
                _Element.AutoCompleteMode = value
            End Set
        End Property

        ' Kept as set.
        Public Property AutoCompleteDisplayMember As String
        Public Property AutoCompleteValueMember As String

        ''' <summary>Releases the element and with it the popup.</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _Element.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A drop-down list of check boxes.</summary>
    Public Class RadCheckedDropDownList
        Inherits RadDropDownList

        Public Event ItemCheckedChanging As RadCheckedListDataItemCancelEventHandler

        Public Sub New()
            AddHandler CheckedDropDownListElement.ItemCheckedChanging, Sub(s, e) RaiseEvent ItemCheckedChanging(Me, e)
        End Sub

        Protected Overrides Function CreateDropDownListElement() As RadDropDownListElement
            Return New RadCheckedDropDownListElement()
        End Function

        Public Overridable Shadows ReadOnly Property ThemeClassName As String
            Get
                Return MyBase.ThemeClassName
            End Get
        End Property

        Public ReadOnly Property CheckedDropDownListElement As RadCheckedDropDownListElement
            Get
                Return DirectCast(DropDownListElement, RadCheckedDropDownListElement)
            End Get
        End Property

        Public Shadows ReadOnly Property Items As RadCheckedListDataItemCollection
            Get
                Return CheckedDropDownListElement.Items
            End Get
        End Property

        Public ReadOnly Property CheckedItems As ReadOnlyCollection(Of RadCheckedListDataItem)
            Get
                Return CheckedDropDownListElement.CheckedItems
            End Get
        End Property
    End Class

End Namespace
