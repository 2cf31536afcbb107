''' <summary>
''' Collects errors while a method runs; ThrowExceptionIfErrors throws it once the method has
''' cleaned up. Its Message is the descriptions of all collected errors, one per line.
''' </summary>
Public Class R_Exception
    Inherits Exception

    Public ReadOnly Property ErrorList As New List(Of R_Error)

#Region "Add"
    ''' <summary>
    ''' Adds the errors of an R_Exception, or the message of any other exception (a WCF
    ''' FaultException too).
    ''' </summary>
    Public Sub Add(ByVal poException As Exception)
        If TypeOf poException Is R_Exception Then
            Add(DirectCast(poException, R_Exception))
        Else
            ErrorList.Add(New R_Error("", poException.Message))
        End If
    End Sub

    Public Sub Add(ByVal poException As R_Exception)
        ErrorList.AddRange(poException.ErrorList)
    End Sub

    Public Sub Add(ByVal poError As R_Error)
        ErrorList.Add(poError)
    End Sub

    Public Sub Add(ByVal pcErrNo As String, ByVal pcErrDescp As String)
        ErrorList.Add(New R_Error(pcErrNo, pcErrDescp))
    End Sub
#End Region

    Public ReadOnly Property Haserror As Boolean
        Get
            Return ErrorList.Count > 0
        End Get
    End Property

    Public Function GetErrorList() As List(Of R_Error)
        Return ErrorList
    End Function

    Public Sub ThrowExceptionIfErrors()
        If Haserror Then
            Throw Me
        End If
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return String.Join(Environment.NewLine, ErrorList.Select(Function(x) x.ErrDescp))
        End Get
    End Property
End Class
