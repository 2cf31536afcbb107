' Stand-in for the grid templates of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.WinControls.UI): templates with their columns, rows and editing rights, relations,
' the master view and the event dispatcher.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    ''' <summary>
    ''' Columns, rows and the editing rights of one level of a grid. The grid's own level is its MasterTemplate;
    ''' child templates (Templates) are kept with their relations but not shown.
    ''' </summary>
    Public Class GridViewTemplate
        Implements ISupportInitialize

        Private ReadOnly _Columns As GridViewColumnCollection
        Private ReadOnly _Rows As GridViewRowCollection
        Private ReadOnly _Templates As GridViewTemplateCollection
        Private _AllowAddNewRow As Boolean = True
        Private _AllowEditRow As Boolean = True
        Private _AllowDeleteRow As Boolean = True
        Private _ReadOnly As Boolean
        Private _AutoSizeColumnsMode As GridViewAutoSizeColumnsMode = GridViewAutoSizeColumnsMode.None
        Friend _Parent As GridViewTemplate
        Friend ColumnsVersion As Integer

        Public Sub New()
            _Columns = New GridViewColumnCollection(Me)
            _Rows = New GridViewRowCollection(Me)
            _Templates = New GridViewTemplateCollection(Me)
        End Sub

        Public ReadOnly Property Columns As GridViewColumnCollection
            Get
                Return _Columns
            End Get
        End Property

        Public ReadOnly Property Rows As GridViewRowCollection
            Get
                Return _Rows
            End Get
        End Property

        ''' <summary>The child templates.</summary>
        Public ReadOnly Property Templates As GridViewTemplateCollection
            Get
                Return _Templates
            End Get
        End Property

        Public ReadOnly Property Parent As GridViewTemplate
            Get
                Return _Parent
            End Get
        End Property

        ''' <summary>The template of the grid itself, at the top of the parent chain.</summary>
        Public ReadOnly Property MasterTemplate As MasterGridViewTemplate
            Get
                Dim loTemplate As GridViewTemplate = Me
                Do While loTemplate._Parent IsNot Nothing
                    loTemplate = loTemplate._Parent
                Loop
                Return TryCast(loTemplate, MasterGridViewTemplate)
            End Get
        End Property

        Public Property AllowAddNewRow As Boolean
            Get
                Return _AllowAddNewRow
            End Get
            Set(value As Boolean)
                _AllowAddNewRow = value
                OnChanged()
            End Set
        End Property

        Public Property AllowEditRow As Boolean
            Get
                Return _AllowEditRow
            End Get
            Set(value As Boolean)
                _AllowEditRow = value
            End Set
        End Property

        Public Property AllowDeleteRow As Boolean
            Get
                Return _AllowDeleteRow
            End Get
            Set(value As Boolean)
                _AllowDeleteRow = value
            End Set
        End Property

        ''' <summary>No cell of the template is edited, no row added or deleted.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value
                OnChanged()
            End Set
        End Property

        Public Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return _AutoSizeColumnsMode
            End Get
            Set(value As GridViewAutoSizeColumnsMode)
                _AutoSizeColumnsMode = value
                OnChanged()
            End Set
        End Property

        ''' <summary>Binding to a data source adds a column for each item property no column shows yet.</summary>
        Public Property AutoGenerateColumns As Boolean = True
        ''' <summary>Kept as set: there is no grouping or filtering here.</summary>
        Public Property EnableGrouping As Boolean = True
        Public Property ShowFilteringRow As Boolean = True
        Public Property ShowHeaderCellButtons As Boolean

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
            OnChanged()
        End Sub

        ''' <summary>Tells the owning grid that what it shows changed.</summary>
        Friend Sub OnChanged()
            Dim loMaster As MasterGridViewTemplate = MasterTemplate
            If loMaster IsNot Nothing AndAlso loMaster.Owner IsNot Nothing AndAlso loMaster Is Me Then loMaster.Owner.OnTemplateChanged()
        End Sub
    End Class

    ''' <summary>The template of the grid itself: its data source, new-row text and event dispatcher.</summary>
    Public Class MasterGridViewTemplate
        Inherits GridViewTemplate

        Private ReadOnly _Owner As RadGridView
        Private ReadOnly _EventDispatcher As EventDispatcher
        Private _DataSource As Object
        Private _NewRowText As String

        Friend Sub New(poOwner As RadGridView)
            _Owner = poOwner
            _EventDispatcher = New EventDispatcher(poOwner)
        End Sub

        Public ReadOnly Property Owner As RadGridView
            Get
                Return _Owner
            End Get
        End Property

        Public ReadOnly Property EventDispatcher As EventDispatcher
            Get
                Return _EventDispatcher
            End Get
        End Property

        ''' <summary>A BindingSource, a DataTable or DataView, or any IList (of DTOs); setting it binds the grid.</summary>
        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                _DataSource = value
                _Owner.Bind()
            End Set
        End Property

        ''' <summary>The prompt the new row shows while it is not current.</summary>
        Public Property NewRowText As String
            Get
                Return If(_NewRowText, Localization.RadGridLocalizationProvider.CurrentProvider.GetLocalizedString(Localization.RadGridLocalizationProvider.AddNewRowString))
            End Get
            Set(value As String)
                _NewRowText = value
                _Owner.RefreshView()
            End Set
        End Property
    End Class

    ''' <summary>Raises the grid's row validation events on behalf of code that validates a row itself.</summary>
    Public Class EventDispatcher
        Public Shared ReadOnly RowValidating As New Object()
        Public Shared ReadOnly RowValidated As New Object()

        Private ReadOnly _Owner As RadGridView

        Friend Sub New(poOwner As RadGridView)
            _Owner = poOwner
        End Sub

        ''' <summary>Raises the grid event poKey names (RowValidating or RowValidated) with poArgs.</summary>
        Public Sub [RaiseEvent](Of T As EventArgs)(poKey As Object, poSender As Object, poArgs As T)
            If poKey Is RowValidating Then
                _Owner.DispatchRowValidating(poSender, CType(CObj(poArgs), RowValidatingEventArgs))
            ElseIf poKey Is RowValidated Then
                _Owner.DispatchRowValidated(poSender, CType(CObj(poArgs), RowValidatedEventArgs))
            End If
        End Sub
    End Class

    ''' <summary>The child templates of a template; adding one sets its Parent.</summary>
    Public Class GridViewTemplateCollection
        Inherits Collection(Of GridViewTemplate)

        Private ReadOnly _Owner As GridViewTemplate

        Public Sub New(poOwner As GridViewTemplate)
            _Owner = poOwner
        End Sub

        Public Sub AddRange(ParamArray paTemplates As GridViewTemplate())
            For Each loTemplate As GridViewTemplate In paTemplates
                Add(loTemplate)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridViewTemplate)
            MyBase.InsertItem(index, item)
            item._Parent = _Owner
        End Sub
    End Class

    ''' <summary>Links a child template to its parent by column names.</summary>
    Public Class GridViewRelation
        Public Property RelationName As String
        Public Property ParentTemplate As GridViewTemplate
        Public Property ChildTemplate As GridViewTemplate
        Public Property ParentColumnNames As New StringCollection()
        Public Property ChildColumnNames As New StringCollection()
    End Class

    Public Class GridViewRelationCollection
        Inherits Collection(Of GridViewRelation)

        Public Sub AddRange(ParamArray paRelations As GridViewRelation())
            For Each loRelation As GridViewRelation In paRelations
                Add(loRelation)
            Next
        End Sub
    End Class

    ''' <summary>The grid's view of its master template: its new row.</summary>
    Public Class GridViewInfo
        Private ReadOnly _TableAddNewRow As GridViewNewRowInfo

        Friend Sub New(poViewTemplate As GridViewTemplate)
            _TableAddNewRow = New GridViewNewRowInfo(poViewTemplate)
        End Sub

        Public ReadOnly Property TableAddNewRow As GridViewNewRowInfo
            Get
                Return _TableAddNewRow
            End Get
        End Property
    End Class

End Namespace
