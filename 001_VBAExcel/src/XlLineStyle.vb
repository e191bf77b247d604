''' <summary>
''' XlLineStyle enumeration 
''' </summary>
Public Enum XlLineStyle
    ''' <summary>
    ''' xlDouble (-4119) has the same number as xlUnderlineStyleDouble in XlUnderlineStyle.
    ''' </summary>
    xlContinuous = 1
    xlDash = -4115
    xlDashDot = 4
    xlDashDotDot = 5
    xlDot = -4118
    xlDouble = -4119
    xlLineStyleNone = -4142
    xlSlantDashDot = 13
End Enum
