''' <summary>
''' XlPageOrientation enumeration.
''' </summary>
Public Enum XlPageOrientation

    ''' <summary>
    ''' Excel's orientation constants: portrait is 1 and landscape is 2.
    ''' </summary>
    xlLandscape = 2
    xlPortrait = 1

End Enum
