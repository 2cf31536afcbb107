''' <summary>
''' Font roles that setFont in R_RadControlExt turns into a Calibri size and style.
''' </summary>
Public Class R_FontTypeEnumeration
    Public Enum eFontType As Integer
        Reguler = 0
        Caption = 1
        Header = 2
        GroupBox = 3
        Notes = 4
    End Enum
End Class
