// Stand-in for Excel's COM server (stub): there is no COM and no Excel on this platform. It holds
// only the types and members that VBA.Excel calls, and keeps real workbooks, sheets and cells in
// memory. Making the application visible writes every sheet of every open workbook to standard
// output, as Excel would show them to the user.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

namespace Excel
{
    public enum XlReferenceStyle { xlA1 = 1, xlR1C1 = -4150 }

    public enum XlSheetVisibility { xlSheetHidden = 0, xlSheetVeryHidden = 2, xlSheetVisible = -1 }

    public class Application
    {
        private bool myVisible;

        public Application() { Workbooks = new Workbooks(this); DisplayAlerts = true; }

        public Workbooks Workbooks { get; private set; }

        public bool DisplayAlerts { get; set; }

        public Window ActiveWindow
        {
            get { return Workbooks.Books.Count == 0 ? null : Workbooks.Books[Workbooks.Books.Count - 1].Window; }
        }

        public bool Visible
        {
            get { return myVisible; }
            set
            {
                myVisible = value;
                if (value)
                    foreach (Workbook book in Workbooks.Books)
                        foreach (Worksheet sheet in book.Worksheets.List)
                        {
                            Console.WriteLine("[" + book.Name + "]" + sheet.Name);
                            sheet.Write(Console.Out);
                        }
            }
        }

        public double InchesToPoints(double Inches) { return Inches * 72; }

        /// <summary>
        /// Quit closes every workbook without saving and never reads DisplayAlerts, whereas Excel
        /// asks about unsaved changes while DisplayAlerts is true.
        /// </summary>
        public virtual void Quit() { Workbooks.Close(); }
    }

    public class ApplicationClass : Application { }

    public class Workbooks
    {
        internal readonly List<Workbook> Books = new List<Workbook>();
        private readonly Application myApplication;
        private int myAdded;

        internal Workbooks(Application application) { myApplication = application; }

        public int Count { get { return Books.Count; } }

        public Workbook Add()
        {
            Workbook book = new Workbook(this, "Book" + (++myAdded), null);
            for (int i = 1; i <= 3; i++) book.Worksheets.List.Add(new Worksheet(book, "Sheet" + i));
            Books.Add(book);
            return book;
        }

        /// <summary>
        /// Open reads the file as tab-separated text into one sheet named after the file, keeps
        /// every cell as a string and ignores Password; Excel reads its own formats, turns numeric
        /// text into numbers and uses the password for protected files.
        /// </summary>
        public Workbook Open(string Filename, object Password = null)
        {
            string[] lines = File.ReadAllLines(Filename);
            Workbook book = new Workbook(this, Path.GetFileName(Filename), Path.GetFullPath(Filename));
            Worksheet sheet = new Worksheet(book, Path.GetFileNameWithoutExtension(Filename));
            book.Worksheets.List.Add(sheet);
            for (int r = 0; r < lines.Length; r++)
            {
                string[] cells = lines[r].Split('\t');
                for (int c = 0; c < cells.Length; c++)
                    if (cells[c].Length > 0) sheet.Values[new Cell(r + 1, c + 1)] = cells[c];
            }
            Books.Add(book);
            return book;
        }

        public Workbook Item(object Index)
        {
            return Lookup.Find(Books, Index, b => b.Name);
        }

        public void Close()
        {
            foreach (Workbook book in Books.ToArray()) book.Close(false);
        }
    }

    public class Workbook
    {
        private readonly Workbooks myParent;
        private readonly string myPath;

        internal Workbook(Workbooks parent, string name, string path)
        {
            myParent = parent;
            myPath = path;
            Name = name;
            Worksheets = new Sheets();
            Window = new Window { Caption = name };
        }

        public string Name { get; private set; }

        public Sheets Worksheets { get; private set; }

        internal Window Window { get; private set; }

        internal Worksheet ActiveSheet { get; set; }

        /// <summary>
        /// With SaveChanges true, only the first sheet is written, as tab-separated text, and a
        /// book never saved goes to its name in the current directory; Excel keeps the file's
        /// format and asks for a file name.
        /// </summary>
        public void Close(bool SaveChanges = false)
        {
            if (SaveChanges)
                using (StreamWriter writer = new StreamWriter(myPath ?? Path.GetFullPath(Name)))
                    Worksheets.List[0].Write(writer);
            myParent.Books.Remove(this);
        }
    }

    public class Sheets
    {
        internal readonly List<Worksheet> List = new List<Worksheet>();

        public int Count { get { return List.Count; } }

        public object Item(object Index) { return Lookup.Find(List, Index, s => s.Name); }
    }

    public class Worksheet
    {
        internal const int Rows = 1048576, Columns = 16384;
        internal readonly Workbook Book;
        internal readonly Dictionary<Cell, object> Values = new Dictionary<Cell, object>();
        internal readonly Dictionary<int, double> Widths = new Dictionary<int, double>();
        internal readonly Dictionary<string, Style> Styles = new Dictionary<string, Style>();
        private string myName;
        private XlSheetVisibility myVisible = XlSheetVisibility.xlSheetVisible;

        internal Worksheet(Workbook book, string name)
        {
            Book = book;
            myName = name;
            PageSetup = new PageSetup();
        }

        public string Name
        {
            get { return myName; }
            set
            {
                if (string.IsNullOrEmpty(value) || value.Length > 31 || value.IndexOfAny(":\\/?*[]".ToCharArray()) >= 0
                    || Book.Worksheets.List.Any(s => s != this && string.Equals(s.myName, value, StringComparison.OrdinalIgnoreCase)))
                    throw new COMException("That name is not valid for a sheet: " + value);
                myName = value;
            }
        }

        public int Index { get { return Book.Worksheets.List.IndexOf(this) + 1; } }

        public XlSheetVisibility Visible
        {
            get { return myVisible; }
            set
            {
                if (value != XlSheetVisibility.xlSheetVisible
                    && !Book.Worksheets.List.Any(s => s != this && s.myVisible == XlSheetVisibility.xlSheetVisible))
                    throw new COMException("A workbook must keep at least one visible sheet.");
                myVisible = value;
            }
        }

        public PageSetup PageSetup { get; private set; }

        public Range Cells { get { return new Range(this, 1, 1, Rows, Columns); } }

        /// <summary>
        /// Replace is ignored, so a call never extends a selection of several sheets, as Excel does
        /// when Replace is false.
        /// </summary>
        public void Select(object Replace = null) { Book.ActiveSheet = this; }

        /// <summary>
        /// Only cells holding values count here, while Excel's UsedRange also takes in cells that
        /// are only formatted.
        /// </summary>
        public Range UsedRange
        {
            get
            {
                if (Values.Count == 0) return new Range(this, 1, 1, 1, 1);
                return new Range(this, Values.Keys.Min(k => k.Row), Values.Keys.Min(k => k.Column),
                    Values.Keys.Max(k => k.Row), Values.Keys.Max(k => k.Column));
            }
        }

        public Range Range(object Cell1, object Cell2 = null) { return Cells.Range(Cell1, Cell2); }

        internal void Write(TextWriter writer)
        {
            Range used = UsedRange;
            for (int r = 1; r <= used.Bottom; r++)
            {
                StringBuilder line = new StringBuilder();
                for (int c = 1; c <= used.Right; c++)
                {
                    object value;
                    if (c > 1) line.Append('\t');
                    if (Values.TryGetValue(new Cell(r, c), out value)) line.Append(Convert.ToString(value, CultureInfo.InvariantCulture));
                }
                writer.WriteLine(line);
            }
        }
    }

    // C# allows no member named as its own class, so Range.Range is declared on this base.
    public abstract class Area
    {
        internal Worksheet mySheet;
        internal int Top, Left, Bottom, Right;

        public Range Range(object Cell1, object Cell2 = null)
        {
            int[] a = Bounds(Cell1), b = Cell2 == null ? a : Bounds(Cell2);
            return new Range(mySheet, Math.Min(a[0], b[0]), Math.Min(a[1], b[1]), Math.Max(a[2], b[2]), Math.Max(a[3], b[3]));
        }

        // Absolute bounds of a Range, or of a reference taken from this range's top-left cell.
        private int[] Bounds(object cell)
        {
            Range range = cell as Range;
            if (range != null) return new[] { range.Top, range.Left, range.Bottom, range.Right };
            int[] p = Reference.Parse(cell);
            return new[] { p[0] == 0 ? 1 : p[0] + Top - 1, p[1] == 0 ? 1 : p[1] + Left - 1,
                p[2] == 0 ? Worksheet.Rows : p[2] + Top - 1, p[3] == 0 ? Worksheet.Columns : p[3] + Left - 1 };
        }

    }

    public class Range : Area
    {
        internal Range(Worksheet sheet, int top, int left, int bottom, int right)
        {
            mySheet = sheet;
            Top = Math.Min(top, bottom); Bottom = Math.Max(top, bottom);
            Left = Math.Min(left, right); Right = Math.Max(left, right);
        }

        private IEnumerable<Cell> All()
        {
            for (int r = Top; r <= Bottom; r++)
                for (int c = Left; c <= Right; c++) yield return new Cell(r, c);
        }

        private IEnumerable<Cell> Stored() { return mySheet.Values.Keys.Where(k => k.Row >= Top && k.Row <= Bottom && k.Column >= Left && k.Column <= Right).ToList(); }

        /// <summary>
        /// Formatting is kept under the exact address text, so a format set on "$A$1:$B$2" is not
        /// seen through "$A$1", unlike Excel, which formats each cell.
        /// </summary>
        private Style Style
        {
            get
            {
                Style style;
                if (!mySheet.Styles.TryGetValue(Address(), out style)) mySheet.Styles[Address()] = style = new Style();
                return style;
            }
        }

        public string Address(XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1)
        {
            string first, last;
            if (Top == 1 && Bottom == Worksheet.Rows)
            {
                first = "$" + Reference.Letters(Left); last = "$" + Reference.Letters(Right);
            }
            else if (Left == 1 && Right == Worksheet.Columns)
            {
                first = "$" + Top; last = "$" + Bottom;
            }
            else
            {
                first = "$" + Reference.Letters(Left) + "$" + Top; last = "$" + Reference.Letters(Right) + "$" + Bottom;
                if (first == last) return first;
            }
            return first + ":" + last;
        }

        public Range EntireRow { get { return new Range(mySheet, Top, 1, Bottom, Worksheet.Columns); } }

        public Range EntireColumn { get { return new Range(mySheet, 1, Left, Worksheet.Rows, Right); } }

        public object Value
        {
            get { return Read(v => v); }
            set { Write(value); }
        }

        public object Value2
        {
            get { return Read(v => v is DateTime ? ((DateTime)v).ToOADate() : v); }
            set { Write(value); }
        }

        /// <summary>
        /// Formulas are stored as text and never calculated: Value and Value2 give back the formula
        /// itself, and this getter returns it as written, without turning A1 references into R1C1
        /// form as Excel does.
        /// </summary>
        public object FormulaR1C1
        {
            get { return Read(v => Convert.ToString(v, CultureInfo.InvariantCulture)); }
            set { Write(value); }
        }

        public object HasFormula
        {
            get
            {
                int formulas = Stored().Count(k => mySheet.Values[k] is string text && text.StartsWith("="));
                if (formulas == 0) return false;
                if (formulas == (Bottom - Top + 1) * (Right - Left + 1)) return true;
                return DBNull.Value;
            }
        }

        public object ColumnWidth
        {
            get
            {
                double[] widths = Enumerable.Range(Left, Right - Left + 1).Select(Width).Distinct().Take(2).ToArray();
                return widths.Length == 1 ? (object)widths[0] : DBNull.Value;
            }
            set
            {
                for (int c = Left; c <= Right; c++) mySheet.Widths[c] = Convert.ToDouble(value, CultureInfo.InvariantCulture);
            }
        }

        /// <summary>
        /// Each column holding values in this range gets its longest text's character count as
        /// width, with no font measuring, and any range is accepted, where Excel requires whole
        /// rows or columns.
        /// </summary>
        public object AutoFit()
        {
            foreach (IGrouping<int, Cell> column in Stored().GroupBy(k => k.Column))
                mySheet.Widths[column.Key] = column.Max(k => Convert.ToString(mySheet.Values[k], CultureInfo.InvariantCulture).Length);
            return true;
        }

        /// <summary>
        /// There is no check that the sheet is active, where Excel's Select fails on an inactive
        /// sheet.
        /// </summary>
        public object Select()
        {
            mySheet.Book.Window.Selection = Address();
            return true;
        }

        public object NumberFormat { get { return Style.NumberFormat; } set { Style.NumberFormat = value; } }

        public object HorizontalAlignment { get { return Style.HorizontalAlignment; } set { Style.HorizontalAlignment = value; } }

        public Font Font { get { return Style.Font; } }

        public Interior Interior { get { return Style.Interior; } }

        public Borders Borders { get { return Style.Borders; } }

        private double Width(int column)
        {
            double width;
            return mySheet.Widths.TryGetValue(column, out width) ? width : 8.43;
        }

        private object Read(Func<object, object> convert)
        {
            object value;
            if (Top == Bottom && Left == Right)
                return mySheet.Values.TryGetValue(new Cell(Top, Left), out value) ? convert(value) : null;
            Array result = Array.CreateInstance(typeof(object), new[] { Bottom - Top + 1, Right - Left + 1 }, new[] { 1, 1 });
            foreach (Cell k in All())
                if (mySheet.Values.TryGetValue(k, out value)) result.SetValue(convert(value), k.Row - Top + 1, k.Column - Left + 1);
            return result;
        }

        /// <summary>
        /// A one-dimensional array is stored whole in every cell, and a block smaller than the
        /// range leaves the other cells as they were; Excel writes a one-dimensional array across a
        /// row and fills extra cells with #N/A.
        /// </summary>
        private void Write(object value)
        {
            Array block = value as Array;
            if (block == null || block.Rank != 2)
            {
                foreach (Cell k in All()) Set(k, value);
                return;
            }
            for (int r = 0; r < block.GetLength(0) && Top + r <= Bottom; r++)
                for (int c = 0; c < block.GetLength(1) && Left + c <= Right; c++)
                    Set(new Cell(Top + r, Left + c), block.GetValue(r + block.GetLowerBound(0), c + block.GetLowerBound(1)));
        }

        private void Set(Cell cell, object value)
        {
            if (value == null || value is DBNull || "".Equals(value)) mySheet.Values.Remove(cell);
            else mySheet.Values[cell] = value;
        }
    }

    public class Font
    {
        public Font() { Name = "Calibri"; Size = 11.0; ColorIndex = -4105; Underline = -4142; }
        public bool Bold { get; set; }
        public bool Italic { get; set; }
        public int ColorIndex { get; set; }
        public string Name { get; set; }
        public double Size { get; set; }
        public bool Strikethrough { get; set; }
        public bool Subscript { get; set; }
        public bool Superscript { get; set; }
        public int Underline { get; set; }

        public string FontStyle
        {
            get { return Bold ? (Italic ? "Bold Italic" : "Bold") : (Italic ? "Italic" : "Regular"); }
            set { Bold = value.Contains("Bold"); Italic = value.Contains("Italic"); }
        }
    }

    public class Interior
    {
        public Interior() { ColorIndex = -4142; Pattern = -4142; PatternColorIndex = -4105; }
        public int ColorIndex { get; set; }
        public int Pattern { get; set; }
        public int PatternColorIndex { get; set; }
    }

    public class Border
    {
        public Border() { ColorIndex = -4105; LineStyle = -4142; Weight = 2; }
        public int ColorIndex { get; set; }
        public int LineStyle { get; set; }
        public int Weight { get; set; }
    }

    public class Borders
    {
        private readonly SortedDictionary<int, Border> myBorders = new SortedDictionary<int, Border>();

        public Borders() { foreach (int index in new[] { 5, 6, 7, 8, 9, 10, 11, 12 }) myBorders[index] = new Border(); }

        public int Count { get { return myBorders.Count; } }

        public Border Item(object Index) { return myBorders[Convert.ToInt32(Index)]; }

        public object ColorIndex { get { return Common(b => b.ColorIndex); } set { foreach (Border b in myBorders.Values) b.ColorIndex = Convert.ToInt32(value); } }

        public object LineStyle { get { return Common(b => b.LineStyle); } set { foreach (Border b in myBorders.Values) b.LineStyle = Convert.ToInt32(value); } }

        public object Weight { get { return Common(b => b.Weight); } set { foreach (Border b in myBorders.Values) b.Weight = Convert.ToInt32(value); } }

        public object Value { get { return LineStyle; } set { LineStyle = value; } }

        private object Common(Func<Border, int> read)
        {
            int[] values = myBorders.Values.Select(read).Distinct().ToArray();
            return values.Length == 1 ? (object)values[0] : DBNull.Value;
        }
    }

    public class PageSetup
    {
        public PageSetup()
        {
            CenterFooter = CenterHeader = LeftFooter = LeftHeader = RightFooter = RightHeader = "";
            PrintArea = PrintTitleColumns = PrintTitleRows = "";
            Orientation = 1; Zoom = 100; FitToPagesTall = FitToPagesWide = 1;
        }
        public string CenterFooter { get; set; }
        public string CenterHeader { get; set; }
        public string LeftFooter { get; set; }
        public string LeftHeader { get; set; }
        public string RightFooter { get; set; }
        public string RightHeader { get; set; }
        public double BottomMargin { get; set; }
        public double TopMargin { get; set; }
        public double LeftMargin { get; set; }
        public double RightMargin { get; set; }
        public double HeaderMargin { get; set; }
        public double FooterMargin { get; set; }
        public bool CenterHorizontally { get; set; }
        public bool CenterVertically { get; set; }
        public object FitToPagesTall { get; set; }
        public object FitToPagesWide { get; set; }
        public int Orientation { get; set; }
        public string PrintArea { get; set; }
        public bool PrintGridlines { get; set; }
        public bool PrintHeadings { get; set; }
        public string PrintTitleColumns { get; set; }
        public string PrintTitleRows { get; set; }
        public object Zoom { get; set; }
    }

    public class Window
    {
        public Window()
        {
            DisplayGridlines = DisplayHeadings = DisplayHorizontalScrollBar = DisplayOutline = true;
            DisplayVerticalScrollBar = DisplayWorkbookTabs = DisplayZeros = true;
            Zoom = 100;
        }
        internal string Selection { get; set; }
        public object Caption { get; set; }
        public bool DisplayFormulas { get; set; }
        public bool DisplayGridlines { get; set; }
        public bool DisplayHeadings { get; set; }
        public bool DisplayHorizontalScrollBar { get; set; }
        public bool DisplayOutline { get; set; }
        public bool DisplayVerticalScrollBar { get; set; }
        public bool DisplayWorkbookTabs { get; set; }
        public bool DisplayZeros { get; set; }
        public bool FreezePanes { get; set; }
        public object Zoom { get; set; }
    }

    internal class Style
    {
        public readonly Font Font = new Font();
        public readonly Interior Interior = new Interior();
        public readonly Borders Borders = new Borders();
        public object NumberFormat = "General";
        public object HorizontalAlignment = 1;
    }

    internal struct Cell
    {
        public readonly int Row, Column;
        public Cell(int row, int column) { Row = row; Column = column; }
    }

    internal static class Lookup
    {
        // Excel's Item: a 1-based index, or a name matched without regard to case.
        public static T Find<T>(List<T> items, object index, Func<T, string> name)
        {
            string text = index as string;
            T found = text != null
                ? items.FirstOrDefault(i => string.Equals(name(i), text, StringComparison.OrdinalIgnoreCase))
                : Convert.ToInt32(index) >= 1 && Convert.ToInt32(index) <= items.Count ? items[Convert.ToInt32(index) - 1] : default(T);
            if (found == null) throw new COMException("Subscript out of range: " + index);
            return found;
        }
    }

    internal static class Reference
    {
        public static string Letters(int column)
        {
            string result = "";
            for (; column > 0; column = (column - 1) / 26) result = (char)('A' + (column - 1) % 26) + result;
            return result;
        }

        // Gives top, left, bottom and right of "B3", "A2:G4", "A:G" or "3:3" (with or without $);
        // 0 stands for every row of a whole column, or every column of a whole row.
        public static int[] Parse(object reference)
        {
            // Only A1-style text is understood: a comma-separated union throws, and names or R1C1
            // text are not resolved as Excel resolves them.
            string[] parts = Convert.ToString(reference, CultureInfo.InvariantCulture).Replace("$", "").ToUpperInvariant().Split(':');
            if (parts.Length > 2 || parts[0].Length == 0) throw new COMException("Not a valid reference: " + reference);
            int[] a = Part(parts[0]), b = Part(parts[parts.Length - 1]);
            Func<int, int, Func<int, int, int>, int> join = (x, y, pick) => x == 0 || y == 0 ? 0 : pick(x, y);
            return new[] { join(a[0], b[0], Math.Min), join(a[1], b[1], Math.Min), join(a[2], b[2], Math.Max), join(a[3], b[3], Math.Max) };
        }

        private static int[] Part(string text)
        {
            int i = 0, column = 0, row = 0;
            for (; i < text.Length && text[i] >= 'A' && text[i] <= 'Z'; i++) column = column * 26 + text[i] - 'A' + 1;
            if (i < text.Length && !int.TryParse(text.Substring(i), NumberStyles.None, CultureInfo.InvariantCulture, out row) || column > Worksheet.Columns || row > Worksheet.Rows || column == 0 && row == 0)
                throw new COMException("Not a valid reference: " + text);
            return new[] { row, column, row, column };
        }
    }
}
