''' <summary>
''' Event data naming the two controls in a swap. The two-argument constructor sets both controls,
''' and they are exposed read-only. The parameterless constructor leaves both as Nothing. ToString
''' returns an empty string, so the object gives no text description.
''' </summary>
Public Class R_AfterSwapItemEventArgs
    Inherits EventArgs

#Region "Properties"

    Private _TargetControl As Object
    ''' <summary>
    ''' Get R_TargetControl of the Control value
    ''' </summary>
    Public ReadOnly Property R_TargetControl() As Object
        Get
            Return _TargetControl
        End Get
    End Property

    Private _SourceControl As Object
    ''' <summary>
    ''' Get R_SourceControl of the Control value
    ''' </summary>
    Public ReadOnly Property R_SourceControl() As Object
        Get
            Return _SourceControl
        End Get
    End Property

#End Region

    Public Sub New()

    End Sub

    Public Sub New(ByVal poTargetControl As Object, ByVal poSourceControl As Object)
        _TargetControl = poTargetControl
        _SourceControl = poSourceControl
    End Sub

    Public Overrides Function ToString() As String
        Return (String.Empty)
    End Function

End Class
