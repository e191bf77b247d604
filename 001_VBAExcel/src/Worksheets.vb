''' <summary>
''' Wraps the workbook's Worksheets collection, which Excel types as Sheets; items are cast to
''' Worksheet.
''' </summary>
Public Class Worksheets
    Inherits ComObject
    Implements IEnumerable
    Implements IEnumerable(Of Worksheet)

    ' The underlying COM object.
    Private mySheets As Global.Excel.Sheets

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Worksheets" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Sheets)
        MyBase.New(parent, RCW)
        mySheets = CType(UnsafeReference, Global.Excel.Sheets)
    End Sub

    ''' <summary>
    ''' Gets the enumerator of the collection.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of Worksheet) Implements IEnumerable(Of Worksheet).GetEnumerator
        ' Sheets yielded by the enumerator register on this collection, not on the workbook.
        Return New WorksheetsEnumerator(Me, mySheets)
    End Function

    ''' <summary>
    ''' Gets the enumerator of the collection
    ''' </summary>
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Worksheets.Count.
    ''' </summary>
    ReadOnly Property Count() As Integer
        Get
            Return mySheets.Count
        End Get
    End Property

    ''' <summary>
    ''' Worksheets.Item[index].
    ''' </summary>
    ''' <param name="index">One-based index.</param>
    Default ReadOnly Property Item(ByVal index As Integer) As Worksheet
        Get
            ' One-based. The cast expects the item to be a worksheet. Each read registers a new
            ' wrapper, even for the same sheet.
            Dim RCW As Global.Excel.Worksheet = CType(mySheets.Item(index), Global.Excel.Worksheet)
            Dim newWorksheet As New Worksheet(Me, RCW)
            SafeReferences.Add(newWorksheet)
            Return newWorksheet
        End Get
    End Property

    ''' <summary>
    ''' Worksheets.Item[name].
    ''' </summary>
    ''' <param name="name"></param>
    Default ReadOnly Property Item(ByVal name As String) As Worksheet
        Get
            ' The name is the tab name, which Excel matches case-insensitively.
            Dim RCW As Global.Excel.Worksheet = CType(mySheets.Item(name), Global.Excel.Worksheet)
            Dim newWorksheet As New Worksheet(Me, RCW)
            SafeReferences.Add(newWorksheet)
            Return newWorksheet
        End Get
    End Property

End Class
