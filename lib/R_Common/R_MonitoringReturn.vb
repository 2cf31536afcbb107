Imports System.Runtime.Serialization

''' <summary>
''' The state of an upload's process, from its status row: the step reached, the status text and
''' lFinish (an eStatusData value).
''' </summary>
<DataContract()>
Public Class R_MonitoringReturn
    <DataMember()> Public Property IStep As Integer
    <DataMember()> Public Property ProcessStatus As String
    <DataMember()> Public Property lFinish As Integer
End Class
