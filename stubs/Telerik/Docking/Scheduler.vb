' Stand-in for the scheduler and gauge controls of the third-party WinForms UI library that R_FrontEnd is built on
' (namespaces Telerik.WinControls.UI and .UI.Gauges). R_FrontEnd sets only their view type and theme.
Namespace Telerik.WinControls.UI

    Public Enum SchedulerViewType
        Day
        MultiDay
        Week
        WorkWeek
        Month
        Timeline
    End Enum

    ''' <summary>The view a scheduler shows.</summary>
    Public Class SchedulerView
        Friend Sub New(peViewType As SchedulerViewType)
            ViewType = peViewType
        End Sub

        Public ReadOnly Property ViewType As SchedulerViewType
    End Class

    ''' <summary>A scheduler; its dates show through a WinForms MonthCalendar.</summary>
    Public Class RadScheduler
        Inherits RadControl

        Private _ActiveView As New SchedulerView(SchedulerViewType.Day)

        Public Sub New()
            Controls.Add(New MonthCalendar With {.Dock = DockStyle.Fill})
        End Sub

        Public Property ActiveViewType As SchedulerViewType
            Get
                Return _ActiveView.ViewType
            End Get
            Set(value As SchedulerViewType)
                If value <> _ActiveView.ViewType Then _ActiveView = New SchedulerView(value)
            End Set
        End Property

        Public ReadOnly Property ActiveView As SchedulerView
            Get
                Return _ActiveView
            End Get
        End Property
    End Class

    Public Class RadSchedulerNavigator
        Inherits RadControl
    End Class

End Namespace

Namespace Telerik.WinControls.UI.Gauges

    Public Class RadRadialGauge
        Inherits RadControl
    End Class

    Public Class RadLinearGauge
        Inherits RadControl
    End Class

    Public Class RadBulletGraph
        Inherits RadControl
    End Class

End Namespace
