''' <summary>
''' Type of Worksheet.Range. Both Item properties are Default, so C# reads them as an indexer:
''' worksheet.Range["A1:G1"].
''' </summary>
Public Interface IRange
    Default ReadOnly Property Item(ByVal cell1 As Object) As Range
    Default ReadOnly Property Item(ByVal cell1 As Object, ByVal cell2 As Object) As Range
End Interface
