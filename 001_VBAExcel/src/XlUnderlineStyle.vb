''' <summary>
''' XlUnderlineStyle enumeration
''' </summary>
Public Enum XlUnderlineStyle

    ''' <summary>
    ''' Members are listed by name, not by value; -4119 equals xlDouble in XlLineStyle.
    ''' </summary>
    xlUnderlineStyleDouble = -4119
    xlUnderlineStyleDoubleAccounting = 5
    xlUnderlineStyleNone = -4142
    xlUnderlineStyleSingle = 2
    xlUnderlineStyleSingleAccounting = 4

End Enum
