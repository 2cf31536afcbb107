' Stand-in for the enumerations and small event data of the third-party WinForms UI library that R_FrontEnd is
' built on (namespaces Telerik.WinControls, .Enumerations, .Data, .UI and .Layouts).
Imports System.ComponentModel

Namespace Telerik.WinControls

    Public Enum ElementVisibility
        Visible
        Hidden
        Collapsed
    End Enum

    Public Enum RadDropDownStyle
        DropDown
        DropDownList
    End Enum

    ''' <summary>
    ''' Only three gradient styles are listed in this stub, while the library's enumeration also has
    ''' others, such as Glass and Gel.
    ''' </summary>
    Public Enum GradientStyles
        Solid
        Linear
        Radial
    End Enum

    Public Enum DisplayStyle
        None
        Text
        Image
        ImageAndText
    End Enum

    <Flags>
    Public Enum ValueResetFlags
        None = 0
        Local = 1
        Binding = 2
        All = Local Or Binding
    End Enum

    ''' <summary>
    ''' Only four easing curves are listed in this stub, while the library's enumeration also offers
    ''' the cubic, quartic and other curves.
    ''' </summary>
    Public Enum RadEasingType
        Linear
        InQuad
        OutQuad
        InOutQuad
    End Enum

    <Flags>
    Public Enum PropertyBindingOptions
        OneWay = 0
        TwoWay = 1
    End Enum

    Public Enum BorderBoxStyle
        SingleBorder
        FourBorders
        OuterInnerBorders
    End Enum

    ''' <summary>Data of a text change that handlers may cancel.</summary>
    Public Class TextChangingEventArgs
        Inherits CancelEventArgs

        Public Sub New(pcOldValue As String, pcNewValue As String)
            OldValue = pcOldValue
            NewValue = pcNewValue
        End Sub

        Public ReadOnly Property OldValue As String
        Public ReadOnly Property NewValue As String
    End Class

    Public Delegate Sub TextChangingEventHandler(sender As Object, e As TextChangingEventArgs)

End Namespace

Namespace Telerik.WinControls.Enumerations

    Public Enum ToggleState
        Off
        [On]
        Indeterminate
    End Enum

    Public Enum SortStyle
        None
        Ascending
        Descending
    End Enum

End Namespace

Namespace Telerik.WinControls.Layouts

    Public Enum Dock
        Left
        Top
        Right
        Bottom
    End Enum

End Namespace

Namespace Telerik.WinControls.Data

    Public Enum NotifyCollectionChangedAction
        Add
        Remove
        Replace
        Move
        Reset
        ItemChanged
    End Enum

    Public Enum CollectionResetReason
        None
        Refresh
    End Enum

    ''' <summary>What changed in a collection: the action, the items and their positions.</summary>
    Public Class NotifyCollectionChangedEventArgs
        Inherits EventArgs

        Public Sub New(peAction As NotifyCollectionChangedAction, Optional poNewItems As IList = Nothing, Optional poOldItems As IList = Nothing,
                       Optional piNewStartingIndex As Integer = -1, Optional piOldStartingIndex As Integer = -1)
            Action = peAction
            NewItems = poNewItems
            OldItems = poOldItems
            NewStartingIndex = piNewStartingIndex
            OldStartingIndex = piOldStartingIndex
        End Sub

        Public ReadOnly Property Action As NotifyCollectionChangedAction
        Public ReadOnly Property NewItems As IList
        Public ReadOnly Property OldItems As IList
        Public ReadOnly Property NewStartingIndex As Integer
        Public ReadOnly Property OldStartingIndex As Integer
        Public Property ResetReason As CollectionResetReason
    End Class

    Public Delegate Sub NotifyCollectionChangedEventHandler(sender As Object, e As NotifyCollectionChangedEventArgs)

End Namespace

Namespace Telerik.WinControls.UI

    Public Enum RadPopupCloseReason
        Mouse
        Keyboard
        AppFocusChange
        CloseCalled
        ParentClosed
    End Enum

    ''' <summary>A control shown as a popup (drop-down menus and lists).</summary>
    Public Interface IPopupControl
        Sub ClosePopup(peReason As RadPopupCloseReason)
    End Interface

    ''' <summary>Why a popup closes; a handler may keep it open by setting Closed to False.</summary>
    Public Class PopupCloseInfo
        Public Sub New(peCloseReason As RadPopupCloseReason, poContext As Object)
            CloseReason = peCloseReason
            Context = poContext
        End Sub

        Public ReadOnly Property CloseReason As RadPopupCloseReason
        Public ReadOnly Property Context As Object
        Public Property Closed As Boolean = True
    End Class

    ''' <summary>Data of a toggle change: the new state.</summary>
    Public Class StateChangedEventArgs
        Inherits EventArgs

        Public Sub New(peToggleState As Enumerations.ToggleState)
            ToggleState = peToggleState
        End Sub

        Public ReadOnly Property ToggleState As Enumerations.ToggleState
    End Class

    Public Delegate Sub StateChangedEventHandler(sender As Object, args As StateChangedEventArgs)

End Namespace
