Public Class WorkbooksEnumerator
    Inherits ComObjectEnumerator
    Implements IEnumerator(Of Workbook)

    ' The underlying COM object.
    Private myWorkbooks As Global.Excel.Workbooks

    ''' <summary>
    '''  Initializes a new instance of the <see cref="WorkbooksEnumerator" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Workbooks)
        MyBase.New(parent, RCW)
        myWorkbooks = RCW
    End Sub

    ''' <summary>
    ''' Returns the current workbook.
    ''' </summary>
    ReadOnly Property Current() As Workbook Implements IEnumerator(Of Workbook).Current
        Get
            ' Each read of Current makes a new wrapper registered on the Workbooks parent, so
            ' reading it twice for one item registers two.
            Dim RCW As Global.Excel.Workbook = myWorkbooks.Item(Index)
            Dim newWorkbook As New Workbook(Parent, RCW)
            Parent.SafeReferences.Add(newWorkbook)
            Return newWorkbook
        End Get
    End Property

    ''' <summary>
    ''' Workbooks.Count().
    ''' </summary>
    Protected Overrides ReadOnly Property Count() As Integer
        Get
            ' Excel is asked on every call, so opening or closing workbooks mid-loop changes the
            ' count.
            Return myWorkbooks.Count()
        End Get
    End Property

    ''' <summary>
    ''' Gets the current workbook.
    ''' </summary>
    Protected Overrides Function GetCurrentElement() As Object
        Return Current
    End Function

End Class
