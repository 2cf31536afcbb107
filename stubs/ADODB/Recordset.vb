' Stand-in for ADODB (ActiveX Data Objects): a fabricated, client-side Recordset that keeps its rows in memory
' and saves them as an XML recordset (the rowset schema format of adPersistXML).
Imports System.Globalization
Imports System.IO
Imports System.Xml

#Region "Enums"
Public Enum DataTypeEnum
    adSmallInt = 2
    adInteger = 3
    adSingle = 4
    adDouble = 5
    adCurrency = 6
    adDate = 7
    adBoolean = 11
    adTinyInt = 16
    adUnsignedTinyInt = 17
    adUnsignedSmallInt = 18
    adUnsignedInt = 19
    adBigInt = 20
    adUnsignedBigInt = 21
    adChar = 129
    adVarChar = 200
End Enum

Public Enum FieldAttributeEnum
    adFldUnspecified = -1
    adFldIsNullable = &H20
End Enum

Public Enum CursorLocationEnum
    adUseServer = 2
    adUseClient = 3
End Enum

Public Enum CursorTypeEnum
    adOpenStatic = 3
End Enum

Public Enum LockTypeEnum
    adLockOptimistic = 3
End Enum

Public Enum PersistFormatEnum
    adPersistADTG = 0
    adPersistXML = 1
End Enum
#End Region

''' <summary>
''' A recordset built from appended fields; rows are added with AddNew and filled through Fields(i).Value.
''' </summary>
Public Class Recordset

#Region "Variable"
    Private ReadOnly _oFields As Fields
    Friend ReadOnly _oRows As New List(Of Object())
    Friend _iCurrentRow As Integer = -1
#End Region

    Public Sub New()
        _oFields = New Fields(Me)
    End Sub

#Region "Property"
    Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Public ReadOnly Property Fields As Fields
        Get
            Return _oFields
        End Get
    End Property
    ''' <summary>
    ''' 0 closed, 1 open (adStateOpen).
    ''' </summary>
    Public Property State As Integer
#End Region

#Region "Method"
    ''' <summary>
    ''' Opens the recordset over its appended fields; this stand-in only fabricates recordsets, so
    ''' Source and ActiveConnection must be Missing.
    ''' </summary>
    Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing,
                    Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenStatic,
                    Optional LockType As LockTypeEnum = LockTypeEnum.adLockOptimistic, Optional Options As Integer = -1)
        If State = 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        ' Unlike ADO, which opens a recordset over a command, table or file through a connection,
        ' this stub throws NotSupportedException for any Source or ActiveConnection other than
        ' Nothing or Missing, so only a fabricated recordset can be opened.
        If Not (Source Is Nothing OrElse TypeOf Source Is Reflection.Missing) OrElse
           Not (ActiveConnection Is Nothing OrElse TypeOf ActiveConnection Is Reflection.Missing) Then
            Throw New NotSupportedException("Only a fabricated recordset (no source, no connection) can be opened.")
        End If
        If _oFields.Count = 0 Then Throw New InvalidOperationException("The recordset has no fields.")
        _oRows.Clear()
        State = 1
    End Sub

    ''' <summary>
    ''' Adds an empty row and makes it the current row; its values are set through Fields(i).Value.
    ''' </summary>
    Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
        _CheckOpen()
        ' FieldList and Values are ignored here, unlike ADO, where they fill the new row's fields;
        ' the new row starts with every value Nothing.
        _oRows.Add(New Object(_oFields.Count - 1) {})
        _iCurrentRow = _oRows.Count - 1
    End Sub

    ''' <summary>
    ''' Writes the fields and rows to pcDestination as an XML recordset; the file must not exist yet.
    ''' </summary>
    Public Sub Save(pcDestination As String, Optional peFormat As PersistFormatEnum = PersistFormatEnum.adPersistADTG)
        _CheckOpen()
        ' ADO's default format, adPersistADTG, is refused with NotSupportedException in this stub,
        ' so callers must pass adPersistXML explicitly.
        If peFormat <> PersistFormatEnum.adPersistXML Then Throw New NotSupportedException("Only adPersistXML is supported.")
        If File.Exists(pcDestination) Then Throw New IOException("File '" & pcDestination & "' already exists.")

        Dim loS As XNamespace = "uuid:BDC6E3F0-6DA3-11d1-A2A3-00AA00C14882"
        Dim loDt As XNamespace = "uuid:C2F41010-65B3-11d1-A29F-00AA00C14882"
        Dim loRs As XNamespace = "urn:schemas-microsoft-com:rowset"
        Dim loZ As XNamespace = "#RowsetSchema"
        Dim loRowType As New XElement(loS + "ElementType", New XAttribute("name", "row"), New XAttribute("content", "eltOnly"),
                                      New XAttribute(loRs + "updatable", "true"))
        For liField As Integer = 0 To _oFields.Count - 1
            Dim loField As Field = _oFields(liField)
            Dim loDataType As New XElement(loS + "datatype", New XAttribute(loDt + "type", _XmlType(loField.Type)))
            If loField.Type = DataTypeEnum.adCurrency Then loDataType.Add(New XAttribute(loRs + "dbtype", "currency"))
            If loField.DefinedSize > 0 AndAlso _XmlType(loField.Type) = "string" Then loDataType.Add(New XAttribute(loDt + "maxLength", loField.DefinedSize))
            Dim loAttribute As New XElement(loS + "AttributeType", New XAttribute("name", XmlConvert.EncodeLocalName(loField.Name)),
                                            New XAttribute(loRs + "number", liField + 1),
                                            New XAttribute(loRs + "nullable", (loField.Attributes And FieldAttributeEnum.adFldIsNullable) <> 0 AndAlso loField.Attributes <> FieldAttributeEnum.adFldUnspecified),
                                            New XAttribute(loRs + "write", "true"), loDataType)
            If XmlConvert.EncodeLocalName(loField.Name) <> loField.Name Then loAttribute.Add(New XAttribute(loRs + "name", loField.Name))
            loRowType.Add(loAttribute)
        Next
        loRowType.Add(New XElement(loS + "extends", New XAttribute("type", "rs:rowbase")))

        Dim loData As New XElement(loRs + "data")
        For Each loValues As Object() In _oRows
            Dim loRow As New XElement(loZ + "row")
            For liField As Integer = 0 To _oFields.Count - 1
                ' A null value is written as a missing attribute.
                If loValues(liField) IsNot Nothing Then
                    loRow.Add(New XAttribute(XmlConvert.EncodeLocalName(_oFields(liField).Name), _XmlValue(loValues(liField))))
                End If
            Next
            loData.Add(loRow)
        Next

        Dim loXml As New XElement("xml", New XAttribute(XNamespace.Xmlns + "s", loS), New XAttribute(XNamespace.Xmlns + "dt", loDt),
                                  New XAttribute(XNamespace.Xmlns + "rs", loRs), New XAttribute(XNamespace.Xmlns + "z", loZ),
                                  New XElement(loS + "Schema", New XAttribute("id", "RowsetSchema"), loRowType), loData)
        loXml.Save(pcDestination)
    End Sub

    Public Sub Close()
        _CheckOpen()
        _oRows.Clear()
        _iCurrentRow = -1
        State = 0
    End Sub

    Private Sub _CheckOpen()
        If State <> 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
    End Sub

    Private Shared Function _XmlType(peType As DataTypeEnum) As String
        Select Case peType
            Case DataTypeEnum.adBoolean : Return "boolean"
            Case DataTypeEnum.adTinyInt : Return "i1"
            Case DataTypeEnum.adSmallInt : Return "i2"
            Case DataTypeEnum.adInteger : Return "int"
            Case DataTypeEnum.adBigInt, DataTypeEnum.adCurrency : Return "i8"
            Case DataTypeEnum.adUnsignedTinyInt : Return "ui1"
            Case DataTypeEnum.adUnsignedSmallInt : Return "ui2"
            Case DataTypeEnum.adUnsignedInt : Return "ui4"
            Case DataTypeEnum.adUnsignedBigInt : Return "ui8"
            Case DataTypeEnum.adSingle : Return "r4"
            Case DataTypeEnum.adDouble : Return "float"
            Case DataTypeEnum.adDate : Return "dateTime"
            Case Else : Return "string"
        End Select
    End Function

    Private Shared Function _XmlValue(poValue As Object) As String
        If TypeOf poValue Is Date Then Return CDate(poValue).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)
        If TypeOf poValue Is Boolean Then Return XmlConvert.ToString(CBool(poValue))
        Return Convert.ToString(poValue, CultureInfo.InvariantCulture)
    End Function
#End Region

End Class

''' <summary>
''' The fields of a recordset, in the order they were appended.
''' </summary>
Public Class Fields
    Private ReadOnly _oRecordset As Recordset
    Private ReadOnly _oFields As New List(Of Field)

    Friend Sub New(poRecordset As Recordset)
        _oRecordset = poRecordset
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _oFields.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(piIndex As Integer) As Field
        Get
            Return _oFields(piIndex)
        End Get
    End Property

    Public Sub Append(Name As String, Type As DataTypeEnum, Optional DefinedSize As Integer = 0,
                      Optional Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldUnspecified, Optional FieldValue As Object = Nothing)
        If _oRecordset.State = 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        _oFields.Add(New Field(_oRecordset, _oFields.Count) With {.Name = Name, .Type = Type, .DefinedSize = DefinedSize, .Attributes = Attrib})
    End Sub
End Class

''' <summary>
''' One field; Value reads and writes the recordset's current row.
''' </summary>
Public Class Field
    Private ReadOnly _oRecordset As Recordset
    Private ReadOnly _iOrdinal As Integer

    Friend Sub New(poRecordset As Recordset, piOrdinal As Integer)
        _oRecordset = poRecordset
        _iOrdinal = piOrdinal
    End Sub

    Public Property Name As String
    Public Property Type As DataTypeEnum
    Public Property DefinedSize As Integer
    Public Property Attributes As FieldAttributeEnum

    ''' <summary>
    ''' DBNull is kept as a null value.
    ''' </summary>
    Public Property Value As Object
        Get
            ' A null field reads back as Nothing here, whereas ADO through COM interop returns
            ' DBNull for a null field value.
            Return _CurrentRow()(_iOrdinal)
        End Get
        Set(value As Object)
            _CurrentRow()(_iOrdinal) = If(IsDBNull(value), Nothing, value)
        End Set
    End Property

    Private Function _CurrentRow() As Object()
        If _oRecordset._iCurrentRow < 0 Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        Return _oRecordset._oRows(_oRecordset._iCurrentRow)
    End Function
End Class
