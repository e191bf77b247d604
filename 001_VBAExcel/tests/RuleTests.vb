Imports System.Runtime.InteropServices
Imports Xunit

''' <summary>
''' The rules that the jobs rest on: release order, disposal, registration, enumeration and caching.
''' </summary>
Public Class RuleTests

    ''' <summary>An Excel application whose Quit, called when its wrapper is released, is written down.</summary>
    Private Class RecordingExcel
        Inherits Global.Excel.ApplicationClass
        Private ReadOnly myName As String
        Private ReadOnly myLog As List(Of String)
        ''' <summary>
        ''' The name is what Quit writes to the shared log.
        ''' </summary>
        Public Sub New(name As String, log As List(Of String))
            myName = name
            myLog = log
        End Sub
        ''' <summary>
        ''' Releasing a wrapper calls Quit on the object it wraps, so the log records the release
        ''' order.
        ''' </summary>
        Public Overrides Sub Quit()
            myLog.Add(myName)
        End Sub
    End Class

    ''' <summary>A wrapper over a RecordingExcel, registered with its parent as the library's own are.</summary>
    Private Class Wrapper
        Inherits ComObject
        ''' <summary>
        ''' Adding itself to the parent's SafeReferences is what lets the parent's release reach
        ''' this wrapper.
        ''' </summary>
        Public Sub New(parent As ComObject, name As String, log As List(Of String))
            MyBase.New(parent, New RecordingExcel(name, log))
            If parent IsNot Nothing Then parent.SafeReferences.Add(Me)
        End Sub
        ''' <summary>
        ''' Makes the protected Dispose callable from the test.
        ''' </summary>
        Public Sub Release()
            Dispose(True)
        End Sub
    End Class

    <Fact>
    Public Sub Disposal_ReleasesChildrenBeforeParentsNewestFirstAndOnlyOnce()
        Dim log As New List(Of String)
        ' Builds the tree root → first → first.child, and root → second.
        Dim root As New Wrapper(Nothing, "root", log)
        Dim first As New Wrapper(root, "first", log)
        Dim child As New Wrapper(first, "first.child", log)
        Dim second As New Wrapper(root, "second", log)
        ' Newer siblings go first (second before first), each wrapper's children before itself,
        ' and root last.
        root.Release()
        Assert.Equal({"second", "first.child", "first", "root"}, log)
        ' Releasing again, or releasing an already released child, adds nothing, so the log stays
        ' at 4.
        root.Release()
        first.Release()
        Assert.Equal(4, log.Count)
        ' Once released, both reference lists throw ObjectDisposedException.
        Assert.Throws(Of ObjectDisposedException)(Function() second.SafeReferences)
        Assert.Throws(Of ObjectDisposedException)(Function() second.UnsafeReference)
    End Sub

    <Fact>
    Public Sub Registration_EachWrapperIsKeptByTheOneThatHandedItOut()
        Using excel As New Application()
            Dim books As Workbooks = excel.Workbooks
            ' Each getter registers the wrapper it returns in its own SafeReferences, so the
            ' newest entry is always the one just handed out.
            Assert.Same(books, excel.SafeReferences.Last())
            Dim book As Workbook = books.Add()
            Assert.Same(book, books.SafeReferences.Last())
            Dim sheets As Worksheets = book.Worksheets
            Assert.Same(sheets, book.SafeReferences.Last())
            Dim sheet As Worksheet = sheets(1)
            Assert.Same(sheet, sheets.SafeReferences.Last())
            Dim range As Range = sheet.Range("A1")
            Assert.Same(range, sheet.SafeReferences.Last())
            ' Each read of Font and EntireRow makes and registers a new wrapper.
            Assert.Same(range.Font, range.SafeReferences.Last())
            Assert.Same(range.EntireRow, range.SafeReferences.Last())
            Dim border As Border = range.Borders(XlBordersIndex.xlEdgeLeft)
            ' A single Border is registered with the Borders collection, not with the range.
            Assert.Same(border, range.Borders.SafeReferences.Last())
            ' The window's parent is the Application, and the window is registered there.
            Assert.Same(excel.ActiveWindow.Parent, excel)
            Assert.IsType(Of Window)(excel.SafeReferences.Last())
            ' Each enumerated sheet is registered with the collection as it is returned.
            For Each listed As Worksheet In sheets
                Assert.Same(listed, sheets.SafeReferences.Last())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Borders_AreMadeOnceForARange()
        Using excel As New Application()
            Dim range As Range = excel.Workbooks.Add().Worksheets(1).Range("A1:B2")
            Dim borders As Borders = range.Borders
            ' The count is taken after the first read, so a second read that made a new Borders
            ' would show up.
            Dim count As Integer = range.SafeReferences.Count
            Assert.Same(borders, range.Borders)
            Assert.Equal(count, range.SafeReferences.Count)
            ' Font, unlike Borders, is not cached.
            Assert.NotSame(range.Font, range.Font)
        End Using
    End Sub

    <Fact>
    Public Sub Enumerators_CountFromOneReadCountEachTimeAndReset()
        Using excel As New Application()
            Dim books As Workbooks = excel.Workbooks
            books.Add()
            Dim walker As IEnumerator(Of Workbook) = books.GetEnumerator()
            Assert.True(walker.MoveNext())
            Assert.Equal("Book1", walker.Current.Name)
            ' Reaching the end does not finish the enumerator; Count is read again, so after the
            ' next Add, MoveNext goes on to Book2.
            Assert.False(walker.MoveNext())
            books.Add()
            Assert.True(walker.MoveNext())
            Assert.Equal("Book2", walker.Current.Name)
            ' Reset goes back to before index 1.
            walker.Reset()
            Assert.True(walker.MoveNext())
            Assert.Equal("Book1", walker.Current.Name)

            Dim sheets As IEnumerator(Of Worksheet) = books(1).Worksheets.GetEnumerator()
            Dim names As New List(Of String)
            While sheets.MoveNext()
                names.Add(sheets.Current.Name)
            End While
            Assert.Equal({"Sheet1", "Sheet2", "Sheet3"}, names)
            sheets.Reset()
            Assert.True(sheets.MoveNext())
            ' Enumeration starts at Index 1.
            Assert.Equal(1, sheets.Current.Index)
        End Using
    End Sub

    <Fact>
    Public Sub WorkbookClose_DisposesTheWrapper()
        Using excel As New Application()
            Dim book As Workbook = excel.Workbooks.Add()
            ' Close without an argument also disposes the wrapper.
            book.Close()
            Assert.Throws(Of ObjectDisposedException)(Function() book.Worksheets)
            Dim saved As Workbook = excel.Workbooks.Add()
            ' Close(False) closes without saving and disposes the wrapper in the same way.
            saved.Close(False)
            Assert.Throws(Of ObjectDisposedException)(Function() saved.UnsafeReference)
            ' Both books are closed, so none is left.
            Assert.Equal(0, excel.Workbooks.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SheetName_ExcelsRefusalReachesTheCaller()
        Using excel As New Application()
            Dim sheet As Worksheet = excel.Workbooks.Add().Worksheets(1)
            ' Refused are: empty, a slash, brackets, a question mark, 32 characters, and "sheet2",
            ' which matches the existing Sheet2 when case is ignored.
            For Each bad As String In {"", "a/b", "a[1]", "what?", New String("x"c, 32), "sheet2"}
                Assert.Throws(Of COMException)(Sub() sheet.Name = bad)
            Next
            ' 31 characters is the longest name accepted.
            sheet.Name = New String("x"c, 31)
            Assert.Equal(31, sheet.Name.Length)
        End Using
    End Sub
End Class
