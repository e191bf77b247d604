''' <summary>
''' XlColorIndex enumeration
''' </summary>
Public Enum XlColorIndex

    ''' <summary>
    ''' Both are Excel's own negative constants; keep the values exactly as defined.
    ''' </summary>
    xlColorIndexAutomatic = -4105
    xlColorIndexNone = -4142

End Enum
