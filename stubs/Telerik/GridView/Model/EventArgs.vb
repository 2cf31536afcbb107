' Stand-in for the grid event data of the third-party WinForms UI library that R_FrontEnd is built on
' (namespaces Telerik.WinControls.UI and Telerik.WinControls).
Imports System.ComponentModel
Imports Telerik.WinControls.Data

Namespace Telerik.WinControls.UI

#Region "Cells"
    Public Class GridViewCellEventArgs
        Inherits EventArgs

        Public Sub New(poRow As GridViewRowInfo, poColumn As GridViewColumn, poActiveEditor As IInputEditor)
            Row = poRow
            Column = poColumn
            ActiveEditor = poActiveEditor
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewColumn
        Public ReadOnly Property ActiveEditor As IInputEditor
    End Class

    Public Class GridViewCellCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(poRow As GridViewRowInfo, poColumn As GridViewColumn, poActiveEditor As IInputEditor)
            Row = poRow
            Column = poColumn
            ActiveEditor = poActiveEditor
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewColumn
        Public ReadOnly Property ActiveEditor As IInputEditor

        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return If(Column Is Nothing, -1, Column.Index)
            End Get
        End Property
    End Class

    ''' <summary>The value an editor is about to commit; Cancel keeps the editor open.</summary>
    Public Class CellValidatingEventArgs
        Inherits GridViewCellCancelEventArgs

        Public Sub New(poRow As GridViewRowInfo, poColumn As GridViewColumn, poValue As Object, poOldValue As Object, poActiveEditor As IInputEditor)
            MyBase.New(poRow, poColumn, poActiveEditor)
            Value = poValue
            OldValue = poOldValue
        End Sub

        Public ReadOnly Property Value As Object
        Public ReadOnly Property OldValue As Object
    End Class

    ''' <summary>A cell element about to be shown; handlers may change its look.</summary>
    Public Class CellFormattingEventArgs
        Inherits EventArgs

        Public Sub New(poCellElement As GridCellElement)
            CellElement = poCellElement
        End Sub

        Public ReadOnly Property CellElement As GridCellElement

        Public ReadOnly Property Column As GridViewColumn
            Get
                Return CellElement.ColumnInfo
            End Get
        End Property

        Public ReadOnly Property Row As GridViewRowInfo
            Get
                Return CellElement.RowInfo
            End Get
        End Property
    End Class

    Public Class HyperlinkOpeningEventArgs
        Inherits CancelEventArgs

        Public Sub New(poRow As GridViewRowInfo, poColumn As GridViewColumn, pcHyperlink As String)
            Row = poRow
            Column = poColumn
            Hyperlink = pcHyperlink
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewColumn
        Public Property Hyperlink As String
    End Class

    Public Class EditorRequiredEventArgs
        Inherits EventArgs

        Public Sub New(poEditorType As Type)
            EditorType = poEditorType
        End Sub

        ''' <summary>The editor type the column asks for; a handler may change it or supply Editor itself.</summary>
        Public Property EditorType As Type
        Public Property Editor As IInputEditor
    End Class

    Public Class GridViewDataErrorEventArgs
        Inherits EventArgs

        Public Sub New(poException As Exception, poRow As GridViewRowInfo, poColumn As GridViewColumn)
            Exception = poException
            Row = poRow
            Column = poColumn
        End Sub

        Public ReadOnly Property Exception As Exception
        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewColumn
        ''' <summary>True makes the grid throw the exception after the handlers ran.</summary>
        Public Property ThrowException As Boolean
    End Class

    ''' <summary>Text is about to be pasted into the current cell; Cancel refuses it.</summary>
    Public Class GridViewClipboardEventArgs
        Inherits CancelEventArgs
    End Class
#End Region

#Region "Rows"
    Public Class GridViewRowEventArgs
        Inherits EventArgs

        Public Sub New(poRow As GridViewRowInfo)
            Row = poRow
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
    End Class

    Public Class GridViewRowCancelEventArgs
        Inherits CancelEventArgs

        Public Sub New(paRows As GridViewRowInfo())
            Rows = paRows
        End Sub

        Public ReadOnly Property Rows As GridViewRowInfo()
    End Class

    Public Class RowValidatingEventArgs
        Inherits CancelEventArgs

        Public Sub New(poRow As GridViewRowInfo)
            Row = poRow
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
    End Class

    Public Class RowValidatedEventArgs
        Inherits EventArgs

        Public Sub New(poRow As GridViewRowInfo)
            Row = poRow
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
    End Class

    Public Class RowFormattingEventArgs
        Inherits EventArgs

        Public Sub New(poRowElement As GridRowElement)
            RowElement = poRowElement
        End Sub

        Public ReadOnly Property RowElement As GridRowElement
    End Class

    ''' <summary>The current row is about to change from CurrentRow to NewRow; Cancel keeps it.</summary>
    Public Class CurrentRowChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(poCurrentRow As GridViewRowInfo, poNewRow As GridViewRowInfo)
            CurrentRow = poCurrentRow
            NewRow = poNewRow
        End Sub

        Public ReadOnly Property CurrentRow As GridViewRowInfo
        Public ReadOnly Property NewRow As GridViewRowInfo
    End Class

    Public Class CurrentRowChangedEventArgs
        Inherits EventArgs

        Public Sub New(poOldRow As GridViewRowInfo, poCurrentRow As GridViewRowInfo)
            OldRow = poOldRow
            CurrentRow = poCurrentRow
        End Sub

        Public ReadOnly Property OldRow As GridViewRowInfo
        Public ReadOnly Property CurrentRow As GridViewRowInfo
    End Class
#End Region

#Region "Grid"
    ''' <summary>The grid showed its data source's rows again (after a bind or a reset of the list).</summary>
    Public Class GridViewBindingCompleteEventArgs
        Inherits EventArgs
    End Class

    Public Class GridViewCollectionChangedEventArgs
        Inherits NotifyCollectionChangedEventArgs

        Public Sub New(peAction As NotifyCollectionChangedAction)
            MyBase.New(peAction)
        End Sub
    End Class

    Public Class GridViewCollectionChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(peAction As NotifyCollectionChangedAction, piOldStartingIndex As Integer)
            Action = peAction
            OldStartingIndex = piOldStartingIndex
        End Sub

        Public ReadOnly Property Action As NotifyCollectionChangedAction
        Public ReadOnly Property OldStartingIndex As Integer
    End Class

    ''' <summary>The context menu about to open; handlers may change its Items or cancel it.</summary>
    Public Class ContextMenuOpeningEventArgs
        Inherits CancelEventArgs

        Public Sub New(poContextMenu As RadDropDownMenu)
            ContextMenu = poContextMenu
        End Sub

        Public Property ContextMenu As RadDropDownMenu
    End Class
#End Region

End Namespace

Namespace Telerik.WinControls

    Public Class ToolTipTextNeededEventArgs
        Inherits EventArgs

        Public Sub New(pcToolTipText As String)
            ToolTipText = pcToolTipText
        End Sub

        Public Property ToolTipText As String
    End Class

End Namespace
