''' <summary>
''' Declares no members, so it carries no state or behaviour.
''' </summary>
Public Class R_ResourceLanguangeEnumeration
End Class
