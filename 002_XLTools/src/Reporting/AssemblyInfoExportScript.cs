/*
 * Exports the member list from the last successful AssemblyInfoScript run, held in ScriptResults,
 * to a new Excel worksheet on a background worker. Run checks that the results and the assembly
 * path are present and passes both as an object array. DoWork writes a header row, a data block
 * with blank rows between classes, and a two-line footer, then formats and names the sheet. Status
 * strings go to the view as progress, and completion reports either the error or success.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using XL.Tools.Data;
using XL.Tools;
using XL.Tools.Reflection;
using VBA.Excel;

namespace XL.Tools.Reporting {
    public class AssemblyInfoExportScript: ActionScript {
        public AssemblyInfoExportScript(IExportView view) { myView = view; }

        public override void Run() {
            // Returning while busy avoids the InvalidOperationException that RunWorkerAsync throws
            // for a worker that is already running.
            if (IsScriptBusy) { return; }

            List<MemberInfoProbe> target = ScriptResults.AssemblyInfoScriptResults;
            // The results stay null until a probe run completes without error, so an export must
            // follow such a run.
            if (target == null) { throw new InvalidOperationException("Missing AssemblyInfoScriptResults"); }

            string path = ScriptResults.AssemblyInfoAssemblyPath;
            if (path == null) { throw new InvalidOperationException("Missing AssemblyInfoAssemblyPath"); }

            // The array order, results then path, must match the casts in DoWork.
            DispatchWorker(new object[] { target, path });
        }

        protected override void Process_DoWork(object sender, DoWorkEventArgs e) { 
            // Runs on the worker thread; an exception thrown here reaches Process_WorkCompleted as
            // e.Error instead of propagating.
            DoWork((BackgroundWorker)sender, (object[])e.Argument);
        }

        protected override void Process_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            // UserState carries one of DoWork's status strings; the percentage is always 0 and is
            // ignored.
            myView.DisplayItem((string)e.UserState);
        }

        protected override void Process_WorkCompleted(object sender, RunWorkerCompletedEventArgs e) {
            if (e.Error != null) { myView.ScriptFailed(e.Error); } 
            else { myView.ScriptCompleted("Export complete.") ; } 
        }

        internal static void DoWork(BackgroundWorker worker, object[] data) {
            var results = (List<MemberInfoProbe>)data[0];
            var assemblyPath = (string)data[1];
            ///-------------------------------------------------------------------
            using (Application excel = new Application()) {
                var wb = excel.Workbooks.Add();
                var ws = wb.Worksheets[1];
                if (worker != null) { worker.ReportProgress(0, "Updating Excel..."); }

                // Each block is written below the previous one by adding its row count to
                // startRow. With one header row and three data rows, the data lands in A2:G4 and
                // startRow ends at 5, so row 5 stays blank and the footer fills rows 6 and 7.
                string startColumn = "A";
                int startRow = 1;
                object[,] block = null;
                string address = null;

                ///-------------- Header --------------                
                block = CreateHeaderBlock();
                address = ComputeExcelAddress(startColumn, startRow, block);
                ws.Range[address].Value = block;
                startRow += block.GetLength(0);

                ///-------------- Data --------------
                block = CreateDataBlockWithGrouping(results);
                address = ComputeExcelAddress(startColumn, startRow, block);
                // An empty block would give an inverted address that reaches back over the header.
                if (block.GetLength(0) > 0) { ws.Range[address].Value = block; }
                startRow += block.GetLength(0);

                ///-------------- Footer --------------
                address = startColumn + (startRow + 1).ToString();
                // The "#,##0" format renders a count of 0 as 0.
                ws.Range[address].Value = "Member Count: " + results.Count.ToString("#,##0");
                address = startColumn + (startRow + 2).ToString();
                ws.Range[address].Value = "Assembly Path: " + assemblyPath;

                ///-------------- Worksheet Formatting --------------
                if (worker != null) { worker.ReportProgress(0, "Formatting worksheet..."); }
                FormatWorksheet(ws);
                // The date-only name is set first so the sheet keeps it if building or assigning
                // the file-based name throws, since that exception is swallowed.
                ws.Name = "Assembly Info (" + DateTime.Today.ToString("MM-dd-yy") + ")";
                try {
                    ws.Name = GetFileNameWithoutExtension(assemblyPath) + " (" + DateTime.Today.ToString("MM-dd-yy") + ")";
                } catch { /* who cares */ }

                ///-------------- Book Formatting --------------
                excel.ActiveWindow.Zoom = 105;
                excel.Visible = true;
            }
        }

        internal static string GetFileNameWithoutExtension(string path) { 
            return System.IO.Path.GetFileNameWithoutExtension(path);
        }

        /// <summary>
        /// The column order here must match the indices in CreateDataBlock and the A:G ranges in
        /// FormatWorksheet.
        /// </summary>
        internal static object[,] CreateHeaderBlock() {
            object[,] block = new object[1, 7];
            block[0, 0] = "Member Name";
            block[0, 1] = "Returns";
            block[0, 2] = "Group";
            block[0, 3] = "Scope";
            block[0, 4] = "Visibility";
            block[0, 5] = "Class";
            block[0, 6] = "Namespace";
            return block;
        }

        /// <summary>
        /// Inserts a null entry wherever ClassName changes from the previous member: classes A, A,
        /// B give A, A, null, B. Members of one class must be adjacent in the input, or that class
        /// is split into several groups.
        /// </summary>
        internal static object[,] CreateDataBlockWithGrouping(List<MemberInfoProbe> results) {
            List<MemberInfoProbe> groupedResults = new List<MemberInfoProbe>();
            string classname = results.Count > 0 ? results[0].ClassName : null;
            foreach (MemberInfoProbe probe in results) {
                if (classname != probe.ClassName) {
                    groupedResults.Add(null);
                    classname = probe.ClassName;
                }
                groupedResults.Add(probe);
            }
            return CreateDataBlock(groupedResults);
        }

        internal static object[,] CreateDataBlock(List<MemberInfoProbe> results) {
            object[,] block = new object[results.Count, 7];
            for (int i = 0; i < results.Count; i++) {
                var probe = results[i];
                // A null separator entry leaves all seven cells null, which produces an empty row.
                if (probe != null) {
                    block[i, 0] = probe.ClassName + "." + probe.Name;
                    block[i, 1] = probe.ReturnTypeName;
                    block[i, 2] = probe.MemberType.ToString();
                    block[i, 3] = probe.Scope;
                    block[i, 4] = probe.Visibility;
                    block[i, 5] = probe.ClassName;
                    block[i, 6] = probe.Namespace;
                }
            }
            return block;
        }

        /// <summary>
        /// Sizes the range from the block: column A, row 2 and a 3 by 7 block give end column 1 + 7
        /// - 1 = 7 (G) and end row 2 + 3 - 1 = 4, so the result is A2:G4.
        /// </summary>
        internal static string ComputeExcelAddress(string columnLetter, int rowNumber, object[,] block) {
            var endingColumn = ConvertColumnLetterToNumber(columnLetter) + block.GetLength(1) - 1;
            var endingColumnLetter = ConvertColumnNumberToLetter(endingColumn);
            var beginningCell = columnLetter + rowNumber.ToString();
            var endingRow = rowNumber + block.GetLength(0) - 1;
            var endingCell = endingColumnLetter + endingRow.ToString();
            return beginningCell + ":" + endingCell;
        }

        /// <summary>
        /// Maps a 1-based column number to letters as base-26 digits in which 26 stands for Z. For
        /// example, 28 gives div 1, mod 2, so AB; 52 gives div 2, mod 0, which is corrected to div
        /// 1, mod 26, so AZ. It expects a number from 1 through 702.
        /// </summary>
        internal static string ConvertColumnNumberToLetter(int n) {
            var div = (int)Math.Floor((double)n / 26);
            var mod = n % 26;
            if (mod == 0) { div -= 1; mod = 26; }
            var r = div == 0 ? string.Empty : (Convert.ToChar(div + 64)).ToString();
            return r + Convert.ToChar(mod + 64).ToString();
        }

        /// <summary>
        /// Expects one or two uppercase letters: AB gives (65 - 64) * 26 + 2 = 28, and G gives 7.
        /// </summary>
        internal static int ConvertColumnLetterToNumber(string s) {
            char l = s.Length == 2 ? s[0] : '\0';
            char r = s.Length == 2 ? s[1] : s[0];
            var a = l == '\0' ? 0 : (Convert.ToInt32(l) - 64) * 26;
            return a + (Convert.ToInt32(r) - 64);
        }

        internal static void FormatWorksheet(Worksheet worksheet) {
            ///-------------------------------------------------
            var headerRange = worksheet.Range["A1:G1"];
            headerRange.Font.Bold = true;                   //make the font bold
            var interior = headerRange.Interior;
            interior.ColorIndex = 37;                       //set the interior color
            interior.Pattern = XlPattern.xlPatternSolid;
            ///-------------------------------------------------
            worksheet.Range["A:A"].ColumnWidth = 60;
            worksheet.Range["B:B"].ColumnWidth = 20;
            worksheet.Range["C:C"].ColumnWidth = 12;
            worksheet.Range["D:D"].ColumnWidth = 12;
            worksheet.Range["E:E"].ColumnWidth = 12;
            worksheet.Range["F:F"].ColumnWidth = 25;
            worksheet.Range["G:G"].ColumnWidth = 30;
            worksheet.Range["A:G"].NumberFormat = "@";
            ///-------------------------------------------------
            worksheet.Range["A2"].Select();
            var app = worksheet.Application;
            app.ActiveWindow.FreezePanes = true;  //Freeze panes at the header
            worksheet.Range["A1"].Select();
            ///-------------------------------------------------
            app.ActiveWindow.DisplayGridlines = false;
            ///-------------------------------------------------
            var pagesetup = worksheet.PageSetup;
            pagesetup.LeftHeader = "";
            // These are Excel header and footer codes: &A prints the sheet name, and the footer
            // prints the page number and page count through &P and &N in 8-point type.
            pagesetup.CenterHeader = "&\"Arial,Bold\"&12&A";
            pagesetup.RightHeader = "";
            pagesetup.LeftFooter = "";
            pagesetup.CenterFooter = "&8&P - &N";
            pagesetup.RightFooter = "";
            pagesetup.LeftMargin = app.InchesToPoints(.3);
            pagesetup.RightMargin = app.InchesToPoints(.3);
            pagesetup.TopMargin = app.InchesToPoints(.6);
            pagesetup.BottomMargin = app.InchesToPoints(.6);
            pagesetup.HeaderMargin = app.InchesToPoints(.3);
            pagesetup.FooterMargin = app.InchesToPoints(.3);
            // UsedRange includes the footer rows, so they are printed too, and row 1 repeats as a
            // title on each printed page.
            pagesetup.PrintArea = worksheet.UsedRange.Address;
            pagesetup.PrintHeadings = false;
            pagesetup.PrintGridlines = true;
            pagesetup.PrintTitleRows = "$1:$1";
            pagesetup.PrintTitleColumns = "";
            pagesetup.CenterHorizontally = true;
            pagesetup.CenterVertically = false;
            pagesetup.Orientation = XlPageOrientation.xlPortrait;
            // Turning Zoom off lets the fit settings apply, which scales the sheet to one page
            // wide with no limit on height.
            pagesetup.Zoom = false;
            pagesetup.FitToPagesWide = 1;
            pagesetup.FitToPagesTall = false;
        }

        private IExportView myView;
    }
}
