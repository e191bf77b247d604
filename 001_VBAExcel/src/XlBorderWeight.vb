''' <summary>
''' XlBorderWeight enumeration 
''' </summary>
Public Enum XlBorderWeight

    ''' <summary>
    ''' Values are Excel's own constants and must not be renumbered; xlMedium is negative.
    ''' </summary>
    xlHairline = 1
    xlMedium = -4138
    xlThick = 4
    xlThin = 2

End Enum
