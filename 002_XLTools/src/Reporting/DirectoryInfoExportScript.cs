using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

using VBA.Excel;

using XL.Tools.Data;
using XL.Tools.IO;
using XL.Tools.Scripts;

namespace XL.Tools.Reporting
{
	public class DirectoryInfoExportScript : ActionScript
	{
		private IExportView myView;
		
		public DirectoryInfoExportScript(IExportView view)
		{
			myView = view;
		}
		
		#region Public Members
		
		public override void Run()
		{
			// A second run is ignored while the worker is busy.
			if (IsScriptBusy)
				return;
			
			var files = ScriptResults.DirectoryInfoScriptResults;
			
			if (files == null)
				throw new InvalidOperationException("Missing DirectoryInfoScriptResults.");
			
			var path = ScriptResults.DirectoryInfoDirectoryPath;
			
			if (path == null)
				throw new InvalidOperationException("Missing DirectoryInfoDirectoryPath.");
			
			// Order matters: DoWork reads files at index 0 and path at index 1.
			object[] data = { files, path };
			
			DispatchWorker(data);
		}
		
		#endregion
		#region Protected Members
		
		protected override void Process_DoWork(object sender, DoWorkEventArgs e)
		{
			DoWork((BackgroundWorker)sender, (object[])e.Argument);
		}
		
		protected override void Process_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			myView.DisplayItem((string)e.UserState);
		}
		
		protected override void Process_WorkCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			if (e.Error == null)
				myView.ScriptCompleted("Export complete.");
			else
				myView.ScriptFailed(e.Error);
		}
		
		#endregion
		
		internal static void DoWork(BackgroundWorker worker, object[] data)
		{
			//
			// Retrieve the inputs from the data array argument.
			//
			
			var files = (List<FileInfo>)data[0];
			var path = (string)data[1];
			
			//
			// Create the Excel Application instance.
			//
			
			using (var excel = new VBA.Excel.Application())
			{
				//
				// Create a workbook to contain the exported data.
				//
				
				var workbook = excel.Workbooks.Add();
				var worksheet = workbook.Worksheets[1];
				
				//
				// Report some feedback.
				//
				
				if (worker != null)
					worker.ReportProgress(0, "Updating Excel...");
				
				//
				// Write each block of text to the sheet.
				//
				
				var column = "A";
				var row = 1;
				
				object[,] block = null;
				string address = null;
				
				block = CreateHeaderBlock();
				address = ComputeExcelAddress(column, row, block);
				worksheet.Range[address].Value = block;
				// Data starts right below the header; each block advances the row by its height.
				row += block.GetLength(0);
				
				block = CreateDataBlockWithGrouping(files, path);
				address = ComputeExcelAddress(column, row, block);
				// An empty block would give an inverted address that reaches back over the header.
				if (block.GetLength(0) > 0)
					worksheet.Range[address].Value = block;
				row += block.GetLength(0);
				
				// Repeating the file count at the bottom is just for our own verification
				
				address = column + (row + 1).ToString();
				// The "#,##0" format shows a zero count as 0.
				worksheet.Range[address].Value = "File Count: " + files.Count.ToString("#,##0");
				
				// Display the search path for future reference
				
				address = column + (row + 2).ToString();
				worksheet.Range[address].Value = "Search Directory: " + path;
				
				//
				// Format the new data.
				//
				
				if (worker != null)
					worker.ReportProgress(0, "Formatting worksheet...");
				
				FormatWorksheet(worksheet);
				
				//
				// Name the new sheet.
				//
				
				worksheet.Name = "Directory Info (" + DateTime.Today.ToString("MM-dd-yy") + ")";
				
				// The dated default is set first so the sheet keeps a name if the directory-based
				// name is rejected.
				try
				{
					worksheet.Name = GetDirectoryName(path) + " (" + DateTime.Today.ToString("MM-dd-yy") + ")";
				}
				catch
				{
					//
					// The directory name may not be a valid worksheet name; 
					// keep the default name in that case.
					//
				}
				
				//
				// Bump it up to 105% for easier reading.
				//
				
				excel.ActiveWindow.Zoom = 105;
				
				//
				// Make it visible.
				//
				
				excel.Visible = true;
			}
		}
		
		internal static string GetDirectoryName(string path)
		{
			// With no separator, LastIndexOf returns -1 and the whole path is returned.
			return path.Substring(path.LastIndexOf(Path.DirectorySeparatorChar) + 1);
		}
		
		internal static object[,] CreateHeaderBlock()
		{
			var result = new object[1, 5];
			
			result[0, 0] = "Relative Path";
			result[0, 1] = "File Name";
			result[0, 2] = "Extension";
			result[0, 3] = "Modified";
			result[0, 4] = "Size";
			
			return result;
		}
		
		internal static object[,] CreateDataBlock(List<FileInfo> files, string searchPath)
		{
			var block = new object[files.Count, 5];
			
			for (var row = 0; row < files.Count; ++row)
			{
				var file = files[row];
				
				if (file != null)
				{
					// Assumes every file lies under searchPath and the path has no trailing
					// separator; the +1 skips the separator. Null entries become blank spacer
					// rows.
					block[row, 0] = file.FullName.Substring(searchPath.Length + 1);
					block[row, 1] = file.Name;
					block[row, 2] = file.Extension;
					block[row, 3] = file.LastWriteTime;
					block[row, 4] = file.Length;
				}
			}
			
			return block;
		}
		
		internal static object[,] CreateDataBlockWithGrouping(List<FileInfo> files, string searchPath)
		{
			var groupedFiles = new List<FileInfo>();
			
			// Seeding with the first file's directory keeps a blank row from appearing before the
			// first group; an empty list yields an empty block.
			var lastDir = files.Count > 0 ? files[0].DirectoryName : string.Empty;
			
			foreach (var file in files)
			{
				// A spacer is inserted on every change of directory, so files of one folder must
				// be adjacent in the input for one blank row per folder.
				if (lastDir != file.DirectoryName)
				{
					groupedFiles.Add(null);
					lastDir = file.DirectoryName;
				}
				
				groupedFiles.Add(file);
			}
			
			return CreateDataBlock(groupedFiles, searchPath);
		}
		
		internal static string ComputeExcelAddress(string columnLetter, int rowNumber, object[,] block)
		{
			var c1 = ConvertColumnLetterToNumber(columnLetter);
			// The end column is the start plus the block width minus one. Example: "A" and 5
			// columns give "E".
			var c2 = c1 + block.GetLength(1) - 1;
			
			var l2 = ConvertColumnNumberToLetter(c2);
			
			// Example: row 2 with a 3-row block gives "A2:E4".
			var r2 = rowNumber + block.GetLength(0) - 1;
			
			return columnLetter + rowNumber + ":" + l2 + r2;
		}
		
		internal static string ConvertColumnNumberToLetter(int n)
		{
			// Maps 1-based column numbers to letters for up to two letters. Example: 28 gives i=1,
			// j=2, so "AB".
			var i = (int)(Math.Floor(n / 26.0));
			var j = n % 26;
			
			// Example: 26 % 26 = 0 (over projected a level)
			
			if (j == 0)
			{
				// A multiple of 26 ends in Z, so borrow one from the high letter. Example: 52
				// gives i=2, j=0, which becomes i=1, j=26, so "AZ".
				-- i;
				j = 26;
			}
			
			var result = i == 0 ? string.Empty : Convert.ToChar(i + 64).ToString();
			
			return result + Convert.ToChar(j + 64);
		}
		
		internal static int ConvertColumnLetterToNumber(string s)
		{
			// Handles only one or two letters, in upper case. Example: "AB" gives 1*26 + 2 = 28.
			var h = s.Length == 2 ? s[0] : '\0';
			var l = s.Length == 2 ? s[1] : s[0];
			
			var result = h == 0 ? 0 : (Convert.ToInt32(h) - 64) * 26;
			
			return result + (Convert.ToInt32(l) - 64);
		}
		
		internal static void FormatWorksheet(Worksheet worksheet)
		{
			// Format the title block.
			
			var titleRange = worksheet.Range["A1:E1"];
			
			titleRange.Font.Bold = true;
			
			var interior = titleRange.Interior;
			
			interior.ColorIndex = 37;
			interior.Pattern = XlPattern.xlPatternSolid;
			
			// Get rid of that nasty scientific notation on some file names
			
			worksheet.Range["A:C"].NumberFormat = "@";
			
			// Autofit the columns then maximize them and set some others
			
			worksheet.Range["A:B"].EntireColumn.AutoFit();
			
			// AutoFit can make columns very wide; the width is capped after fitting.
			if ((double)worksheet.Range["A:A"].ColumnWidth > 65)
				worksheet.Range["A:A"].ColumnWidth = 65;
			
			if ((double)worksheet.Range["B:B"].ColumnWidth > 35)
				worksheet.Range["B:B"].ColumnWidth = 35;
			
			worksheet.Range["C:C"].ColumnWidth = 10;
			worksheet.Range["D:D"].ColumnWidth = 10;
			
			worksheet.Range["D:D"].NumberFormat = "mm/dd/yy";
			worksheet.Range["D:D"].HorizontalAlignment = XlHAlign.xlHAlignCenter;
			
			worksheet.Range["E:E"].ColumnWidth = 10;
			worksheet.Range["E:E"].NumberFormat = "#,##0";
			worksheet.Range["E:E"].HorizontalAlignment = XlHAlign.xlHAlignRight;
			
			// Move selection to A2 and freeze the title block panes.
			
			worksheet.Range["A2"].Select();
			worksheet.Application.ActiveWindow.FreezePanes = true;
			
			// Select its A1 ... (don't want no stinkin' highlighting)
			
			worksheet.Range["A1"].Select();
			
			// Hide the gridlines on screen; they are still printed.
			
			var application = worksheet.Application;
			
			application.ActiveWindow.DisplayGridlines = false;
			
			// Set up the page geometry for printing.
			
			var pageSetup = worksheet.PageSetup;
			
			pageSetup.LeftHeader   = "";
			pageSetup.CenterHeader = "&\"Arial,Bold\"&12&A";
			pageSetup.RightHeader  = "";
			
			pageSetup.LeftFooter   = "";
			pageSetup.CenterFooter = "&8&P - &N";
			pageSetup.RightFooter  = "";
			
			pageSetup.LeftMargin   = application.InchesToPoints(0.7);
			pageSetup.RightMargin  = application.InchesToPoints(0.7);
			pageSetup.TopMargin    = application.InchesToPoints(0.6);
			pageSetup.BottomMargin = application.InchesToPoints(0.6);
			
			pageSetup.HeaderMargin = application.InchesToPoints(0.3);
			pageSetup.FooterMargin = application.InchesToPoints(0.3);
			
			// Computed after all cells are written so the print area covers the totals rows.
			pageSetup.PrintArea = worksheet.UsedRange.Address;
			
			pageSetup.PrintHeadings = false;
			pageSetup.PrintGridlines = true;
			
			pageSetup.PrintTitleRows = "$1:$1";
			pageSetup.PrintTitleColumns = "";
			
			pageSetup.CenterHorizontally = true;
			pageSetup.CenterVertically = false;
			
			pageSetup.Orientation = XlPageOrientation.xlPortrait;
			// Zoom must be false for the FitToPages settings to apply; one page wide, any number
			// of pages tall.
			pageSetup.Zoom = false;
			pageSetup.FitToPagesWide = 1;
			pageSetup.FitToPagesTall = false;
		}
	}
}
