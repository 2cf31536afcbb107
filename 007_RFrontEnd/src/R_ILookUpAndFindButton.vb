''' <summary>
''' Receives the return object of a lookup or find as an untyped Object.
''' </summary>
Public Interface R_ILookUpAndFindButton
    Sub _ReturnLookUpAndFind(ByVal poReturnObject As Object)
End Interface
