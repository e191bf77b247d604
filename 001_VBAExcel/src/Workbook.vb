''' <summary>
''' Wraps one open workbook. Children returned here are registered, so they are released with it.
''' </summary>
Public Class Workbook
    Inherits ComObject

    ' The COM object
    Private myWorkbook As Global.Excel.Workbook

    ''' <summary>
    '''  Initializes a new instance of the <see cref="Workbook" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Workbook)
        MyBase.New(parent, RCW)
        myWorkbook = CType(UnsafeReference, Global.Excel.Workbook)
    End Sub

    ''' <summary>
    ''' Closes the workbook without saving.
    ''' </summary>
    Public Sub Close()
        ' Changes are discarded, then the wrapper is disposed, so it must not be used afterwards.
        myWorkbook.Close(SaveChanges:=False)
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Closes the workbook saving it first if requested.
    ''' </summary>
    ''' <param name="save"></param>
    Public Sub Close(ByVal save As Boolean)
        ' Dispose runs only after Excel has closed the workbook. If Close throws, the wrapper
        ' stays live.
        myWorkbook.Close(SaveChanges:=save)
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Workbook.Name
    ''' </summary>
    ReadOnly Property Name() As String
        Get
            Return myWorkbook.Name
        End Get
    End Property

    ''' <summary>
    ''' Workbook.Worksheets.
    ''' </summary>
    ReadOnly Property Worksheets() As Worksheets
        Get
            ' Every read builds and registers a new Worksheets wrapper.
            Dim obj As Global.Excel.Sheets = myWorkbook.Worksheets
            Dim col As New Worksheets(Me, obj)
            SafeReferences.Add(col)
            Return col
        End Get
    End Property

End Class
