''' <summary>
''' XlPattern enumeration
''' </summary>
Public Enum XlPattern

    ''' <summary>
    ''' xlPatternAutomatic (-4105) matches xlColorIndexAutomatic, and xlPatternNone (-4142) matches
    ''' the None members of XlColorIndex, XlLineStyle and XlUnderlineStyle.
    ''' </summary>
    xlPatternAutomatic = -4105
    xlPatternChecker = 9
    xlPatternCrissCross = 16
    xlPatternDown = -4121
    xlPatternGray16 = 17
    xlPatternGray25 = -4124
    xlPatternGray50 = -4125
    xlPatternGray75 = -4126
    xlPatternGray8 = 18
    xlPatternGrid = 15
    xlPatternHorizontal = -4128
    xlPatternLightDown = 13
    xlPatternLightHorizontal = 11
    xlPatternLightUp = 14
    xlPatternLightVertical = 12
    ''' <summary>
    ''' -4142 is shared with the other None members, so a value alone does not tell which enum it
    ''' came from.
    ''' </summary>
    xlPatternNone = -4142
    xlPatternSemiGray75 = 10
    xlPatternSolid = 1
    xlPatternUp = -4162
    xlPatternVertical = -4166

End Enum
