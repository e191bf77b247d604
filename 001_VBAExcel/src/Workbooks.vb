''' <summary>
''' Wraps the application's workbook collection. Every workbook returned is a new wrapper registered
''' here.
''' </summary>
Public Class Workbooks
    Inherits ComObject
    Implements IEnumerable
    Implements IEnumerable(Of Workbook)

    ' The COM object.
    Private myWorkbooks As Global.Excel.Workbooks

    ''' <summary>
    '''  Initializes a new instance of the <see cref="Workbooks" /> class.
    ''' </summary>
    Friend Sub New(ByVal parent As ComObject, ByVal RCW As Global.Excel.Workbooks)
        MyBase.New(parent, RCW)
        myWorkbooks = CType(UnsafeReference, Global.Excel.Workbooks)
    End Sub

    ''' <summary>
    ''' Workbooks.Add.
    ''' </summary>
    Public Function Add() As Workbook
        Dim RCW As Global.Excel.Workbook = myWorkbooks.Add()
        Dim newWorkbook As New Workbook(Me, RCW)
        SafeReferences.Add(newWorkbook)
        Return newWorkbook
    End Function

    ''' <summary>
    ''' Workbooks.Close.
    ''' </summary>
    Public Sub Close()
        ' Excel closes all open workbooks first; this wrapper is disposed only if that call
        ' succeeds.
        myWorkbooks.Close()
        Dispose(True)
    End Sub

    ''' <summary>
    ''' Gets the enumerator of the collection.
    ''' </summary>
    Public Function GetEnumerator() As IEnumerator(Of Workbook) Implements IEnumerable(Of Workbook).GetEnumerator
        ' Each enumeration gets a fresh enumerator, and the workbooks it yields register on this
        ' collection.
        Return New WorkbooksEnumerator(Me, myWorkbooks)
    End Function

    ''' <summary>
    ''' Gets the enumerator of the collection
    ''' </summary>
    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Workbooks.Open.
    ''' </summary>
    ''' <param name="path"></param>
    Public Function Open(ByVal path As String) As Workbook
        ' The path goes to Excel unchanged; a missing file surfaces as a COM exception.
        Dim RCW As Global.Excel.Workbook = myWorkbooks.Open(path)
        Dim newWorkbook As New Workbook(Me, RCW)
        SafeReferences.Add(newWorkbook)
        Return newWorkbook
    End Function

    ''' <summary>
    ''' Worbooks.Open.
    ''' </summary>
    ''' <param name="path"></param>
    Public Function Open(ByVal path As String, ByVal password As String) As Workbook
        ' Only the open password is supplied; no write-reservation password is passed.
        Dim RCW As Global.Excel.Workbook = myWorkbooks.Open(path, Password:=password)
        Dim newWorkbook As New Workbook(Me, RCW)
        SafeReferences.Add(newWorkbook)
        Return newWorkbook
    End Function

    ''' <summary>
    ''' Workbooks.Count.
    ''' </summary>
    ReadOnly Property Count() As Integer
        Get
            Return myWorkbooks.Count
        End Get
    End Property

    ''' <summary>
    ''' Workbooks.Item(1-based index).
    ''' </summary>
    ''' <param name="index">One-based index.</param>
    Default ReadOnly Property Item(ByVal index As Integer) As Workbook
        Get
            ' One-based: 1 is the first workbook and Count the last. Repeated reads give distinct
            ' wrappers for the same workbook.
            Dim RCW As Global.Excel.Workbook = myWorkbooks.Item(index)
            Dim newWorkbook As New Workbook(Me, RCW)
            SafeReferences.Add(newWorkbook)
            Return newWorkbook
        End Get
    End Property


    ''' <summary>
    ''' Workbooks.Item(name).
    ''' </summary>
    ''' <param name="name"></param>
    Default ReadOnly Property Item(ByVal name As String) As Workbook
        Get
            ' The name must match Workbook.Name, which is the file name without its folder, not a
            ' full path.
            Dim RCW As Global.Excel.Workbook = myWorkbooks.Item(name)
            Dim newWorkbook As New Workbook(Me, RCW)
            SafeReferences.Add(newWorkbook)
            Return newWorkbook
        End Get
    End Property
End Class
