Imports System.ServiceModel.Configuration

''' <summary>
''' Configuration element of R_ContextBehavior, registered under
''' system.serviceModel/extensions/behaviorExtensions as
''' &lt;add name="R_Context" type="R_Common.R_ContextBehaviorElement, R_Common" /&gt;.
''' </summary>
Public Class R_ContextBehaviorElement
    Inherits BehaviorExtensionElement

    Public Overrides ReadOnly Property BehaviorType As Type
        Get
            Return GetType(R_ContextBehavior)
        End Get
    End Property

    Protected Overrides Function CreateBehavior() As Object
        Return New R_ContextBehavior()
    End Function
End Class
