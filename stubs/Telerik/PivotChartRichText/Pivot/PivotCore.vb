' Stand-in for the pivot data side of the third-party WinForms UI library that R_FrontEnd is built on
' (namespace Telerik.Pivot.Core): the data source, the row/column fields and the value fields of a pivot.
Imports System.ComponentModel

Namespace Telerik.Pivot.Core

    Public Enum PivotAxis
        Rows
        Columns
    End Enum

    Public Enum AggregateFunctions
        Sum
        Count
    End Enum

    ''' <summary>A field of the data source taken into the pivot, shown under DisplayName.</summary>
    Public MustInherit Class PivotFieldDescription
        Private _DisplayName As String

        Public Property PropertyName As String

        ''' <summary>The caption; the default caption unless set.</summary>
        Public Property DisplayName As String
            Get
                Return If(String.IsNullOrEmpty(_DisplayName), DefaultDisplayName(), _DisplayName)
            End Get
            Set(value As String)
                _DisplayName = value
            End Set
        End Property

        Protected Overridable Function DefaultDisplayName() As String
            Return PropertyName
        End Function
    End Class

    ''' <summary>A row or column field: the rows of the data source are grouped by its values.</summary>
    Public Class PropertyGroupDescription
        Inherits PivotFieldDescription
    End Class

    ''' <summary>A value field: its values are aggregated per row and column group.</summary>
    Public Class PropertyAggregateDescription
        Inherits PivotFieldDescription

        Public Property AggregateFunction As AggregateFunctions = AggregateFunctions.Sum

        ''' <summary>"Sum of Amount" and the like, read through the pivot localization provider.</summary>
        Protected Overrides Function DefaultDisplayName() As String
            Return String.Format(Telerik.WinControls.UI.PivotStringId.Localize(AggregateFunction.ToString() & " of {0}"), PropertyName)
        End Function
    End Class

    ''' <summary>
    ''' A pivot data source over a list in memory: a DataTable (its rows), a DataView or any list of objects,
    ''' whose fields are the columns or public properties of the items.
    ''' </summary>
    Public Class LocalDataSourceProvider
        Private _ItemsSource As Object

        Friend Event ItemsSourceChanged As EventHandler

        Public Property ItemsSource As Object
            Get
                Return _ItemsSource
            End Get
            Set(value As Object)
                _ItemsSource = value
                RaiseEvent ItemsSourceChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Function GetItems() As IEnumerable
            If _ItemsSource Is Nothing Then Return New Object() {}
            Return DirectCast(ListBindingHelper.GetList(_ItemsSource), IEnumerable)
        End Function

        Friend Function GetFields() As PropertyDescriptorCollection
            If _ItemsSource Is Nothing Then Return PropertyDescriptorCollection.Empty
            Return ListBindingHelper.GetListItemProperties(_ItemsSource)
        End Function
    End Class

End Namespace
