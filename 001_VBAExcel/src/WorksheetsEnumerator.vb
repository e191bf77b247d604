''' <summary>
''' Walks the sheets by index. Each read of Current adds a new Worksheet wrapper to the references
''' of the Worksheets parent.
''' </summary>
Public Class WorksheetsEnumerator
    Inherits ComObjectEnumerator
    Implements IEnumerator(Of Worksheet)

    ' The underlying COM object.
    Private mySheets As Global.Excel.Sheets

    ''' <summary>
    '''  Initializes a new instance of the <see cref="WorksheetsEnumerator" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Sheets)
        MyBase.New(parent, RCW)
        mySheets = RCW
    End Sub

    ''' <summary>
    ''' Worksheets.Item(Index).
    ''' </summary>
    ReadOnly Property Current() As Worksheet Implements IEnumerator(Of Worksheet).Current
        Get
            ' Index comes from the base enumerator and is passed unchanged to Excel's Item.
            Dim RCW As Global.Excel.Worksheet = CType(mySheets.Item(Index), Global.Excel.Worksheet)
            Dim newWorksheet As New Worksheet(Parent, RCW)
            Parent.SafeReferences.Add(newWorksheet)
            Return newWorksheet
        End Get
    End Property

    ''' <summary>
    ''' Worksheets.Count()
    ''' </summary>
    Protected Overrides ReadOnly Property Count() As Integer
        Get
            ' Read from Excel on each call, so sheets added or deleted while enumerating change
            ' the count.
            Return mySheets.Count()
        End Get
    End Property

    ''' <summary>
    ''' Worksheets.Current.
    ''' </summary>
    Protected Overrides Function GetCurrentElement() As Object
        Return Current
    End Function
End Class
