' Contract exposing one settable string property, R_ResourceId.
Imports System.Reflection

<Obfuscation(Exclude:=True, ApplyToMembers:=True)>
Friend Interface R_IResourceLanguage
    Property R_ResourceId As String
End Interface
