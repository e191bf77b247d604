Imports VBA.Excel

''' <summary>
''' Goes once through VBA.Excel's calls: workbooks, sheets, values, formatting, page setup and window.
''' </summary>
Module Program
    Sub Main()
        ' The file is looked for next to the executable; it is read as tab-separated rows, and
        ' Close(True) at the end writes it back, so a run changes this file.
        Dim data As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "people.tsv")
        Dim excel As New Application()
        excel.DisplayAlerts = False
        ' InchesToPoints converts at 72 points per inch, so 1.5 inches prints as 108.
        Console.WriteLine("visible={0} alerts={1} 1.5in={2}pt", excel.Visible, excel.DisplayAlerts, excel.InchesToPoints(1.5))

        ' Workbooks made, opened, found and listed; Count is read again on every MoveNext.
        Dim book As Workbook = excel.Workbooks.Add()
        Dim people As Workbook = excel.Workbooks.Open(data)
        ' The enumerator rereads Count on each MoveNext, so the book added inside the loop is also
        ' listed: Book1, people.tsv, then Book2, three in all.
        For Each listed As Workbook In excel.Workbooks
            Console.WriteLine("workbook {0} (Book2 is added while Book1 is listed)", listed.Name)
            If listed.Name = "Book1" Then excel.Workbooks.Add()
        Next
        ' Workbooks(1) is one-based and gives the first book added, Book1; a string index looks a
        ' book up by name.
        Console.WriteLine("count={0} first={1} byName={2}", excel.Workbooks.Count, excel.Workbooks(1).Name, excel.Workbooks("people.tsv").Name)

        ' Sheets listed with their 1-based Index, found, selected, renamed and hidden.
        Dim sheets As Worksheets = book.Worksheets
        ' A new workbook has Sheet1 to Sheet3, listed with Index 1 to 3.
        For Each listed As Worksheet In sheets
            Console.WriteLine("sheet {0} {1}", listed.Index, listed.Name)
        Next
        ' Name lookup ignores case, so "sheet2" finds Sheet2.
        Dim sheet As Worksheet = sheets("sheet2")
        sheet.Select()
        sheet.Name = "Summary"
        Try
            ' A "/" is refused by Excel with a COMException; catching it lets the run go on.
            sheet.Name = "Bad/Name"
        Catch ex As Exception
            Console.WriteLine("refused: {0}", ex.Message)
        End Try
        ' Hiding a sheet keeps its place in the collection, so sheets(3) still reaches it.
        sheets(3).Visible = XlSheetVisibility.xlSheetHidden
        ' sheets(2) and sheet are the same sheet, so this prints Summary and index 2.
        Console.WriteLine("{0} is sheet {1}; sheet 3 visible={2}", sheets(2).Name, sheet.Index, sheets(3).Visible)

        ' Values, a formula and addresses.
        sheet.Range("A1").Value = "Name"
        sheet.Range("B1").Value = "Visits"
        ' The 2×2 array fills A2:B3 row by row: text in column A, counts in column B.
        sheet.Range("A2", "B3").Value = New Object(,) {{"Ann", 3}, {"Bob", 4}}
        ' The relative references are taken from B4, so R[-2]C:R[-1]C means B2:B3 and the sum is 3
        ' + 4 = 7.
        sheet.Range("B4").FormulaR1C1 = "=SUM(R[-2]C:R[-1]C)"
        ' Value stores the date; Value2 reads it back as Excel's serial day number, not as a
        ' DateTime.
        sheet.Range("C1").Value = New DateTime(2024, 1, 31)
        Dim block As Range = sheet.Range("A2:B3")
        ' Read back, Value is one-based, so (1,1) is A2 and (2,2) is B3; block("B2") is relative
        ' to the block's top-left A2, one column right and one row down, so it is B3 too.
        Console.WriteLine("{0} holds {1} and {2}; {3} relative B2 is {4}", block.Address, block.Value(1, 1), block.Value(2, 2), block.Address, block("B2").Value)
        ' EntireRow gives $2:$3 and EntireColumn gives $A:$B; UsedRange is the smallest box around
        ' written cells, A1 to C4 here.
        Console.WriteLine("B4 {0} HasFormula={1}; C1 Value2={2}; rows {3}; columns {4}; used {5}",
            sheet.Range("B4").FormulaR1C1, sheet.Range("B4").HasFormula, sheet.Range("C1").Value2,
            block.EntireRow.Address, block.EntireColumn.Address, sheet.UsedRange.Address)
        ' Cells takes an address string here, just as Range does for one cell.
        sheet.Cells("A2").Select()

        ' Formatting; Borders is made once for a range.
        Dim header As Range = sheet.Range("A1:B1")
        header.Font.Bold = True
        ' With Bold also set, FontStyle reads back as both styles together (L5 sets them the other
        ' way round).
        header.Font.Italic = True
        header.Interior.ColorIndex = 37
        header.Interior.Pattern = XlPattern.xlPatternSolid
        ' An index picks one edge; the collection without an index, as on the next line, sets
        ' every edge, the double bottom included.
        header.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
        header.Borders.Weight = XlBorderWeight.xlThick
        sheet.Range("B:B").NumberFormat = "#,##0"
        sheet.Range("B:B").HorizontalAlignment = XlHAlign.xlHAlignRight
        sheet.Range("C:C").ColumnWidth = 12
        sheet.Range("A:A").AutoFit()
        Console.WriteLine("font={0} color={1} bottom={2} weight={3} sameBorders={4}",
            header.Font.FontStyle, header.Interior.ColorIndex, header.Borders(XlBordersIndex.xlEdgeBottom).LineStyle,
            header.Borders.Weight, header.Borders Is header.Borders)
        Console.WriteLine("B format={0} align={1}; widths A={2} C={3} A:C={4}", sheet.Range("B:B").NumberFormat,
            sheet.Range("B:B").HorizontalAlignment, sheet.Range("A:A").ColumnWidth, sheet.Range("C:C").ColumnWidth,
            If(IsDBNull(sheet.Range("A:C").ColumnWidth), "mixed", "same"))

        ' Page setup and window.
        Dim page As PageSetup = sheet.PageSetup
        page.Orientation = XlPageOrientation.xlLandscape
        ' Half an inch is 36 points.
        page.LeftMargin = excel.InchesToPoints(0.5)
        ' "&A" is Excel's header code for the sheet's name.
        page.CenterHeader = "&A"
        ' The print area is copied from the used range at this moment; cells written later are not
        ' in it.
        page.PrintArea = sheet.UsedRange.Address
        page.PrintTitleRows = "$1:$1"
        ' Zoom set to False switches to fit-to-pages; FitToPagesTall False leaves the height free,
        ' so the print is one page wide and as many pages tall as needed.
        page.Zoom = False
        page.FitToPagesWide = 1
        page.FitToPagesTall = False
        Console.WriteLine("page {0} left={1} header={2} area={3} titles={4} zoom={5} wide={6}", page.Orientation,
            page.LeftMargin, page.CenterHeader, page.PrintArea, page.PrintTitleRows, page.Zoom, page.FitToPagesWide)
        ' ActiveWindow is Nothing until a workbook exists and then follows the newest added
        ' workbook (L6), so it may not show the Summary sheet.
        Dim window As Window = excel.ActiveWindow
        window.Zoom = 120
        window.FreezePanes = True
        window.DisplayGridlines = False
        window.Caption = "Example"
        Console.WriteLine("window {0} zoom={1} frozen={2} gridlines={3}", window.Caption, window.Zoom, window.FreezePanes, window.DisplayGridlines)

        ' A workbook saved and closed; its wrapper is disposed.
        people.Worksheets(1).Range("C3").Value = 5
        people.Close(True)
        ' Index 2 is the third line, which now ends with the 5 written to C3.
        Console.WriteLine("saved: {0}", IO.File.ReadAllLines(data)(2))
        Try
            ' Close disposes the wrapper, so any later use throws ObjectDisposedException.
            people.Worksheets.Count.ToString()
        Catch ex As ObjectDisposedException
            Console.WriteLine("closed workbook is disposed: {0}", ex.GetType().Name)
        End Try

        ' Shown, then quit; every wrapper handed out is released.
        excel.Visible = True
        ' Quit releases every wrapper handed out, children before parents.
        excel.Quit()
        Try
            sheet.Range("A1").Value = "late"
        Catch ex As ObjectDisposedException
            Console.WriteLine("quit: the sheet was released with the application")
        End Try
        Try
            ' The Application wrapper itself is disposed by the first Quit, so a second one
            ' throws.
            excel.Quit()
        Catch ex As ObjectDisposedException
            Console.WriteLine("a second Quit: {0}", ex.GetType().Name)
        End Try
    End Sub
End Module
