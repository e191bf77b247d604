''' <summary>
''' XlSheetVisibility enumeration.
''' </summary>
Public Enum XlSheetVisibility

    ''' <summary>
    ''' Worksheet.Visible casts these directly to Excel's enum. Visible is -1, not 1.
    ''' </summary>
    xlSheetHidden = 0
    xlSheetVeryHidden = 2
    xlSheetVisible = -1

End Enum
