''' <summary>
''' The eight members cover each value from 5 through 12 exactly once.
''' </summary>
Public Enum XlBordersIndex

    xlDiagonalDown = 5
    xlDiagonalUp = 6
    xlEdgeBottom = 9
    xlEdgeLeft = 7
    xlEdgeRight = 10
    xlEdgeTop = 8
    xlInsideHorizontal = 12
    xlInsideVertical = 11

End Enum
