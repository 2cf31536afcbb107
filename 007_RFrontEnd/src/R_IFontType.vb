''' <summary>
''' Exposes one font type setting of type R_FontTypeEnumeration.eFontType.
''' </summary>
Friend Interface R_IFontType
    Property R_FontType As R_FontTypeEnumeration.eFontType
End Interface
