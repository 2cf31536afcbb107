Imports BPM00200Common

Namespace BPM00201ServiceRef

    ''' <summary>
    ''' Result of BPM00201ServiceClient.Svc_R_GetRecordAsync, raised with Svc_R_GetRecordCompleted.
    ''' Reading Result rethrows the call's error.
    ''' </summary>
    Public Class Svc_R_GetRecordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The values the proxy passes back for this call. Only the first element is read, and it
        ''' is read as the record.
        ''' </summary>
        Private ReadOnly results() As Object

        ''' <summary>
        ''' Cancellation, the error and the user state go to the base class, which Result checks
        ''' before it touches results.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As BPM00201DTO
            Get
                ' This throws when the call failed or was cancelled. On failure it wraps Error; on
                ' cancellation it throws an InvalidOperationException. So results(0) is read only
                ' after a call that succeeded.
                MyBase.RaiseExceptionIfNecessary()
                ' CType throws if the first element is some type other than BPM00201DTO. A Nothing
                ' element gives Nothing.
                Return CType(Me.results(0), BPM00201DTO)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result of BPM00201ServiceClient.Svc_R_SaveAsync, raised with Svc_R_SaveCompleted.
    ''' Reading Result rethrows the call's error.
    ''' </summary>
    Public Class Svc_R_SaveCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The values the proxy passes back for the save call. As with the record call, only the
        ''' first element is read, as a BPM00201DTO.
        ''' </summary>
        Private ReadOnly results() As Object

        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As BPM00201DTO
            Get
                ' This is the same guard as in Svc_R_GetRecordCompletedEventArgs. A failed or
                ' cancelled save throws here instead of returning a record.
                MyBase.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), BPM00201DTO)
            End Get
        End Property
    End Class
End Namespace
