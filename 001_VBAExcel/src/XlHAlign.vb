''' <summary>
''' XlHAlign enumeration
''' </summary>
Public Enum XlHAlign

    ''' <summary>
    ''' Range.HorizontalAlignment passes these numbers straight to Excel, so each must match Excel's
    ''' own constant.
    ''' </summary>
    xlHAlignCenter = -4108
    xlHAlignCenterAcrossSelection = 7
    xlHAlignDistributed = -4117
    xlHAlignFill = 5
    xlHAlignGeneral = 1
    xlHAlignJustify = -4130
    xlHAlignLeft = -4131
    xlHAlignRight = -4152

End Enum
