Imports System.Runtime.Serialization

''' <summary>
''' The envelope and body of an e-mail: addresses separated by ";", the body as HTML when
''' FLAG_HTML is set, else as plain text.
''' </summary>
<DataContract()>
Public Class R_EmailEngineMessage
    <DataMember()> Public Property EMAIL_FROM As String
    <DataMember()> Public Property EMAIL_TO As String
    <DataMember()> Public Property EMAIL_CC As String
    <DataMember()> Public Property EMAIL_BCC As String
    <DataMember()> Public Property EMAIL_SUBJECT As String
    <DataMember()> Public Property EMAIL_BODY As String
    <DataMember()> Public Property FLAG_HTML As Boolean
End Class
