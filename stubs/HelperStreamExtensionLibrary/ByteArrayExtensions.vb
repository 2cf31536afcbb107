' Stand-in for the outside HelperStreamExtensionLibrary: the Byte().Slices extension that cuts data into upload chunks.
Imports System.Runtime.CompilerServices

''' <summary>
''' Extensions on byte arrays.
''' </summary>
Public Module ByteArrayExtensions

#Region "Slices"
    ''' <summary>
    ''' Cuts the array into consecutive slices of piChunkSize bytes, in order. The last slice holds
    ''' the bytes left over; with plPadLastSlice it is filled up with zero bytes to piChunkSize.
    ''' </summary>
    <Extension>
    Public Iterator Function Slices(poData As Byte(), piChunkSize As Integer, plPadLastSlice As Boolean) As IEnumerable(Of Byte())
        If piChunkSize <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(piChunkSize))
        For liStart As Integer = 0 To poData.Length - 1 Step piChunkSize
            Dim liLength As Integer = Math.Min(piChunkSize, poData.Length - liStart)
            Dim loSlice(If(plPadLastSlice, piChunkSize, liLength) - 1) As Byte
            Array.Copy(poData, liStart, loSlice, 0, liLength)
            Yield loSlice
        Next
    End Function
#End Region

End Module
