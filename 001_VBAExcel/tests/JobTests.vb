Imports System.IO
Imports System.Runtime.InteropServices
Imports Xunit

''' <summary>
''' One test a job, L1 to L6, through the wrappers on the Excel stand-in.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub L1_StartsShowsConvertsAndQuitReleasesEverything()
        ' There is no Using here, because Quit is the release under test.
        Dim excel As New Application()
        excel.Visible = False
        excel.DisplayAlerts = False
        Assert.False(excel.Visible)
        Assert.False(excel.DisplayAlerts)
        ' 1.5 inches at 72 points per inch.
        Assert.Equal(108.0, excel.InchesToPoints(1.5))
        ' A child wrapper is kept so the test can show that Quit also disposes it.
        Dim books As Workbooks = excel.Workbooks
        books.Add()
        excel.Quit()
        ' A Function lambda is used because Add returns a value.
        Assert.Throws(Of ObjectDisposedException)(Function() books.Add())
        Assert.Throws(Of ObjectDisposedException)(Sub() excel.Quit())
    End Sub

    <Fact>
    Public Sub L2_WorkbooksAreMadeOpenedFoundListedAndClosed()
        Dim file As String = Path.GetTempFileName()
        ' Two tab-separated rows; row 2 holds "b" and "2".
        IO.File.WriteAllText(file, "a" & vbTab & "1" & vbLf & "b" & vbTab & "2" & vbLf)
        Using excel As New Application()
            Dim books As Workbooks = excel.Workbooks
            books.Add()
            Dim opened As Workbook = books.Open(file)
            ' Opening the same file again, here with a password, adds a second, separate workbook,
            ' so Count is 3.
            books.Open(file, "secret")
            Assert.Equal(3, books.Count)
            Assert.Equal("Book1", books(1).Name)
            ' Both opened copies have the file's name; lookup by name returns a book with that
            ' name.
            Assert.Equal(Path.GetFileName(file), books(Path.GetFileName(file)).Name)
            ' Workbooks enumerates in the order books were added, and LINQ works on it because it
            ' yields Workbook.
            Assert.Equal({"Book1", Path.GetFileName(file), Path.GetFileName(file)}, books.Select(Function(b) b.Name))
            ' Values read from the text file come back as strings, "2" and not 2.
            Assert.Equal(Of Object)("2", opened.Worksheets(1).Range("B2").Value)

            opened.Worksheets(1).Range("B2").Value = "20"
            opened.Close(True)
            Assert.Equal("b" & vbTab & "20", IO.File.ReadAllLines(file)(1))
            ' Closing Book1 leaves only the second copy of the file, so Count is 1.
            books(1).Close()
            Assert.Equal(1, books.Count)
            ' Workbooks.Close closes all books that are left.
            books.Close()
            Assert.Equal(0, excel.Workbooks.Count)
            ' Opening a missing file only has to throw; its exception type is not fixed.
            Assert.ThrowsAny(Of Exception)(Function() excel.Workbooks.Open(file & ".missing"))
        End Using
    End Sub

    <Fact>
    Public Sub L3_SheetsAreFoundListedSelectedRenamedHiddenAndShown()
        Using excel As New Application()
            Dim sheets As Worksheets = excel.Workbooks.Add().Worksheets
            Assert.Equal(3, sheets.Count)
            Assert.Equal({"Sheet1", "Sheet2", "Sheet3"}, sheets.Select(Function(s) s.Name))
            ' Lookup ignores case: "SHEET2" finds Sheet2.
            Dim sheet As Worksheet = sheets("SHEET2")
            sheet.Select()
            ' Both overloads of Select are called: with no argument and with False.
            sheet.Select(False)
            sheet.Name = "Summary"
            Assert.Equal(2, sheets("Summary").Index)
            ' Excel refuses a name already in use, and its COMException reaches the caller.
            Assert.Throws(Of COMException)(Sub() sheet.Name = "Sheet1")
            sheet.Visible = XlSheetVisibility.xlSheetHidden
            ' Hiding keeps the sheet at index 2.
            Assert.Equal(XlSheetVisibility.xlSheetHidden, sheets(2).Visible)
            sheet.Visible = XlSheetVisibility.xlSheetVisible
            Assert.Equal(XlSheetVisibility.xlSheetVisible, sheet.Visible)
            ' One value written to a 2×2 range fills all four cells.
            sheet.Range("B3", "C4").Value = 1
            ' UsedRange starts at the first written cell, not at A1.
            Assert.Equal("$B$3:$C$4", sheet.UsedRange.Address)
            Assert.Equal("$A$1:$D$4", sheet.Range("A1:D4").Address)
            Assert.Equal("$B$3", sheet.Cells("B3").Address)
            Assert.NotNull(sheet.PageSetup)
        End Using
    End Sub

    <Fact>
    Public Sub L4_ValuesAndFormulasAreWrittenAndReadBack()
        Using excel As New Application()
            Dim sheet As Worksheet = excel.Workbooks.Add().Worksheets(1)
            Dim block As Range = sheet.Range("B2:C3")
            ' The array literal is zero-based but is written from B2 on.
            block.Value = New Object(,) {{"a", 1}, {"b", 2}}
            ' Read back, the array is one-based: read(1,1) is B2 and read(2,1) is B3.
            Dim read As Object(,) = CType(block.Value, Object(,))
            Assert.Equal(Of Object)({"a", "b"}, {read(1, 1), read(2, 1)})
            ' block("B2") is relative to the block's top-left B2, one column right and one row
            ' down, so it is C3, which holds 2.
            Assert.Equal(Of Object)(2, block("B2").Value)
            Assert.Equal("$C$3", block("B2").Address)
            ' The two-argument form is relative too: A1 to B1 of the block is its first row,
            ' B2:C2.
            Assert.Equal("$B$2:$C$2", block("A1", "B1").Address)
            Assert.Equal("$2:$3", block.EntireRow.Address)
            Assert.Equal("$B:$C", block.EntireColumn.Address)

            sheet.Range("D1").Value2 = New DateTime(2024, 1, 31)
            ' Value2 gives Excel's serial day number as a Double; Value gives a DateTime.
            Assert.Equal(Of Object)(45322.0, sheet.Range("D1").Value2)
            Assert.Equal(Of Object)(New DateTime(2024, 1, 31), sheet.Range("D1").Value)
            sheet.Range("D2").FormulaR1C1 = "=R[-1]C+1"
            Assert.Equal("=R[-1]C+1", sheet.Range("D2").FormulaR1C1)
            Assert.Equal(Of Object)(True, sheet.Range("D2").HasFormula)
            Assert.Equal(Of Object)(False, sheet.Range("D1").HasFormula)
            ' HasFormula over a mix of formula and constant cells gives DBNull.
            Assert.Equal(Of Object)(DBNull.Value, sheet.Range("D1:D2").HasFormula)
            Assert.True(sheet.Range("D2").Select())
        End Using
    End Sub

    <Fact>
    Public Sub L5_FormattingIsSetAndReadBack()
        Using excel As New Application()
            Dim sheet As Worksheet = excel.Workbooks.Add().Worksheets(1)
            Dim header As Range = sheet.Range("A1:B1")
            header.Font.FontStyle = "Bold Italic"
            header.Font.Size = 14
            header.Interior.ColorIndex = 37
            header.Interior.Pattern = XlPattern.xlPatternSolid
            ' LineStyle on the whole collection sets every edge, which is why the top edge reads
            ' continuous.
            header.Borders.LineStyle = XlLineStyle.xlContinuous
            header.Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlThick
            ' "@" is Excel's text number format.
            header.NumberFormat = "@"
            header.HorizontalAlignment = XlHAlign.xlHAlignCenter

            ' A new wrapper over the same cells shows that the settings live on the cells, not in
            ' the first wrapper.
            Dim again As Range = sheet.Range("A1:B1")
            Assert.True(again.Font.Bold And again.Font.Italic)
            Assert.Equal(14.0, again.Font.Size)
            Assert.Equal(37, again.Interior.ColorIndex)
            Assert.Equal(XlPattern.xlPatternSolid, again.Interior.Pattern)
            Assert.Equal(XlLineStyle.xlContinuous, again.Borders(XlBordersIndex.xlEdgeTop).LineStyle)
            Assert.Equal(XlBorderWeight.xlThick, again.Borders(XlBordersIndex.xlEdgeBottom).Weight)
            Assert.Equal("@", again.NumberFormat)
            Assert.Equal(XlHAlign.xlHAlignCenter, again.HorizontalAlignment)

            sheet.Range("A2").Value = "a rather long text"
            sheet.Range("B:B").ColumnWidth = 20
            sheet.Range("A:A").AutoFit()
            ' AutoFit widens column A to 18.0 for this text.
            Assert.Equal(Of Object)(18.0, sheet.Range("A:A").ColumnWidth)
            ' Columns A and B now differ, so their common width is DBNull.
            Assert.Equal(Of Object)(DBNull.Value, sheet.Range("A:B").ColumnWidth)
            ' An untouched column keeps Excel's default width, 8.43.
            Assert.Equal(Of Object)(8.43, sheet.Range("C:C").ColumnWidth)
        End Using
    End Sub

    <Fact>
    Public Sub L6_PageSetupAndWindowKeepTheirSettings()
        Using excel As New Application()
            ' No window exists before the first workbook.
            Assert.Null(excel.ActiveWindow)
            Dim sheet As Worksheet = excel.Workbooks.Add().Worksheets(1)
            Dim page As PageSetup = sheet.PageSetup
            page.TopMargin = excel.InchesToPoints(0.5)
            page.CenterFooter = "&P"
            page.PrintArea = "$A$1:$C$9"
            page.PrintTitleRows = "$1:$1"
            page.Orientation = XlPageOrientation.xlLandscape
            page.Zoom = False
            page.FitToPagesWide = 1
            page.CenterHorizontally = True
            Dim pageAgain As PageSetup = sheet.PageSetup
            ' Half an inch is 36 points.
            Assert.Equal(36.0, pageAgain.TopMargin)
            Assert.Equal({"&P", "$A$1:$C$9", "$1:$1"}, {pageAgain.CenterFooter, pageAgain.PrintArea, pageAgain.PrintTitleRows})
            Assert.Equal(XlPageOrientation.xlLandscape, pageAgain.Orientation)
            ' Zoom is an Object: after switching to fit-to-pages it reads False, not a number.
            Assert.Equal(Of Object)(False, pageAgain.Zoom)
            Assert.Equal(Of Object)(1, pageAgain.FitToPagesWide)
            Assert.True(pageAgain.CenterHorizontally)

            Dim window As Window = excel.ActiveWindow
            ' The caption defaults to the workbook's name.
            Assert.Equal("Book1", window.Caption)
            window.Zoom = 105
            window.FreezePanes = True
            window.DisplayGridlines = False
            window.DisplayZeros = False
            ' A fresh wrapper reads the same settings, so they are stored on the window, not in
            ' the wrapper.
            Dim windowAgain As Window = excel.ActiveWindow
            Assert.Equal(105, windowAgain.Zoom)
            Assert.True(windowAgain.FreezePanes)
            Assert.False(windowAgain.DisplayGridlines Or windowAgain.DisplayZeros)
            excel.Workbooks.Add()
            ' Adding a workbook moves ActiveWindow to that book.
            Assert.Equal("Book2", excel.ActiveWindow.Caption)
        End Using
    End Sub
End Class
