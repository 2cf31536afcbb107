' Stand-in for the list view of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): the items of a data source shown through a WinForms ListView in details
' view, item drag and drop through the element drag-and-drop service.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    ''' <summary>An item of a RadListView: one object of its data source.</summary>
    Public Class ListViewDataItem
        Friend Sub New(poOwner As RadListViewElement, poDataBoundItem As Object)
            Owner = poOwner
            DataBoundItem = poDataBoundItem
        End Sub

        Public ReadOnly Property DataBoundItem As Object
        Public ReadOnly Property Owner As RadListViewElement

        Public ReadOnly Property ListView As RadListViewElement
            Get
                Return Owner
            End Get
        End Property
    End Class

    Public Class ListViewDataItemCollection
        Inherits ReadOnlyCollection(Of ListViewDataItem)

        Friend Sub New(poItems As IList(Of ListViewDataItem))
            MyBase.New(poItems)
        End Sub
    End Class

    ''' <summary>The element of an item's row.</summary>
    Public Class BaseListViewVisualItem
        Inherits LightVisualElement

        Friend Sub New(poData As ListViewDataItem)
            Data = poData
        End Sub

        Public ReadOnly Property Data As ListViewDataItem
    End Class

    ''' <summary>The drag-and-drop target over an item: Bounds is the item's row in the control.</summary>
    Public Class DetailListViewDataCellElement
        Inherits LightVisualElement

        Friend Sub New(poRowElement As BaseListViewVisualItem)
            RowElement = poRowElement
        End Sub

        Public ReadOnly Property RowElement As BaseListViewVisualItem

        Public ReadOnly Property Row As ListViewDataItem
            Get
                Return RowElement.Data
            End Get
        End Property
    End Class

    ''' <summary>The view of the items; the drag-and-drop target over the free area of the list.</summary>
    Public Class DetailListViewElement
        Inherits LightVisualElement

        ''' <summary>Kept as set; the drag shows the system pointer.</summary>
        Public Property DragHint As Bitmap

        Public ReadOnly Property ViewElement As RadElement
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class ListViewDragDropService
        Inherits RadDragDropService

        Friend Sub New(poOwner As RadListViewElement)
            Owner = poOwner
        End Sub

        Public ReadOnly Property Owner As RadListViewElement
    End Class

    Public Class RadListViewElement
        Inherits LightVisualElement

        Friend ReadOnly ItemList As New List(Of ListViewDataItem)

        Friend Sub New()
            Items = New ListViewDataItemCollection(ItemList)
            Children.Add(ViewElement)
            DragDropService = New ListViewDragDropService(Me)
        End Sub

        Public ReadOnly Property Items As ListViewDataItemCollection
        Public ReadOnly Property ViewElement As New DetailListViewElement()
        Public ReadOnly Property DragDropService As ListViewDragDropService
    End Class

    ''' <summary>
    ''' Shows the objects of DataSource (a list, a BindingSource…) as rows, one column per property; a list that
    ''' reports its changes (IBindingList) is shown again after each change. With AllowDragDrop, dragging a row
    ''' starts ListViewElement.DragDropService with the row's element; the targets are the row under the mouse
    ''' (DetailListViewDataCellElement) or the view (DetailListViewElement).
    ''' </summary>
    Public Class RadListView
        Inherits RadControl

        Private ReadOnly _ListView As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False}
        Private ReadOnly _ListViewElement As New RadListViewElement()
        Private _DataSource As Object
        Private _BindingList As IBindingList
        Private _DownItem As ListViewItem
        Private _DownPoint As Point

        Public Sub New()
            RootElement.Children.Add(_ListViewElement)
            Controls.Add(_ListView)
            AddHandler _ListView.MouseDown, AddressOf ListView_MouseDown
            AddHandler _ListView.MouseMove, AddressOf ListView_MouseMove
        End Sub

        Public ReadOnly Property ListViewElement As RadListViewElement
            Get
                Return _ListViewElement
            End Get
        End Property

        Public ReadOnly Property Items As ListViewDataItemCollection
            Get
                Return _ListViewElement.Items
            End Get
        End Property

        Public Property AllowDragDrop As Boolean

        Public Property MultiSelect As Boolean
            Get
                Return _ListView.MultiSelect
            End Get
            Set(value As Boolean)
                _ListView.MultiSelect = value
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                If _BindingList IsNot Nothing Then RemoveHandler _BindingList.ListChanged, AddressOf List_ListChanged
                _DataSource = value
                _BindingList = TryCast(ListBindingHelper.GetList(value), IBindingList)
                If _BindingList IsNot Nothing Then AddHandler _BindingList.ListChanged, AddressOf List_ListChanged
                ShowItems()
            End Set
        End Property

        Public ReadOnly Property SelectedItems As List(Of ListViewDataItem)
            Get
                Return _ListView.SelectedItems.Cast(Of ListViewItem)().Select(Function(x) DirectCast(x.Tag, ListViewDataItem)).ToList()
            End Get
        End Property

        Public Property SelectedItem As ListViewDataItem
            Get
                Return SelectedItems.FirstOrDefault()
            End Get
            Set(value As ListViewDataItem)
                For Each loRow As ListViewItem In _ListView.Items
                    loRow.Selected = loRow.Tag Is value
                Next
            End Set
        End Property

        Private Sub List_ListChanged(sender As Object, e As ListChangedEventArgs)
            ShowItems()
        End Sub

        ''' <summary>Builds the items and rows from the data source again, keeping the selected objects selected.</summary>
        Private Sub ShowItems()
            Dim loSelected As List(Of Object) = SelectedItems.Select(Function(x) x.DataBoundItem).ToList()
            Dim loList As IList = TryCast(ListBindingHelper.GetList(_DataSource), IList)
            Dim loProperties As PropertyDescriptorCollection = ListBindingHelper.GetListItemProperties(_DataSource)
            _ListView.BeginUpdate()
            _ListView.Items.Clear()
            _ListView.Columns.Clear()
            For Each loProperty As PropertyDescriptor In loProperties
                _ListView.Columns.Add(loProperty.DisplayName, 120)
            Next
            If _ListView.Columns.Count = 0 Then _ListView.Columns.Add("", 200)
            _ListViewElement.ItemList.Clear()
            If loList IsNot Nothing Then
                For Each loObject As Object In loList
                    Dim loItem As New ListViewDataItem(_ListViewElement, loObject)
                    _ListViewElement.ItemList.Add(loItem)
                    Dim loTexts As String() = If(loProperties.Count = 0, {Convert.ToString(loObject)},
                        loProperties.Cast(Of PropertyDescriptor)().Select(Function(x) Convert.ToString(x.GetValue(loObject))).ToArray())
                    _ListView.Items.Add(New ListViewItem(loTexts) With {.Tag = loItem}).Selected = loSelected.Contains(loObject)
                Next
            End If
            _ListView.EndUpdate()
        End Sub

        ''' <summary>The row under poPoint (its Bounds in this control's coordinates), else the view element.</summary>
        Public Overrides Function ElementFromPoint(poPoint As Point) As RadElement
            Dim loPoint As Point = _ListView.PointToClient(PointToScreen(poPoint))
            Dim loRow As ListViewItem = _ListView.GetItemAt(loPoint.X, loPoint.Y)
            If loRow Is Nothing Then Return _ListViewElement.ViewElement
            Dim loCell As New DetailListViewDataCellElement(New BaseListViewVisualItem(DirectCast(loRow.Tag, ListViewDataItem)))
            loCell.Bounds = New Rectangle(PointToClient(_ListView.PointToScreen(loRow.Bounds.Location)), loRow.Bounds.Size)
            Return loCell
        End Function

        Private Sub ListView_MouseDown(sender As Object, e As MouseEventArgs)
            _DownItem = If(e.Button = MouseButtons.Left, _ListView.GetItemAt(e.X, e.Y), Nothing)
            _DownPoint = e.Location
        End Sub

        Private Sub ListView_MouseMove(sender As Object, e As MouseEventArgs)
            If _DownItem Is Nothing OrElse (e.Button And MouseButtons.Left) = 0 OrElse Not AllowDragDrop Then Return
            If Math.Abs(e.X - _DownPoint.X) < SystemInformation.DragSize.Width AndAlso Math.Abs(e.Y - _DownPoint.Y) < SystemInformation.DragSize.Height Then Return
            Dim loItem As ListViewDataItem = DirectCast(_DownItem.Tag, ListViewDataItem)
            _DownItem = Nothing
            _ListViewElement.DragDropService.Start(New BaseListViewVisualItem(loItem))
        End Sub
    End Class

End Namespace
