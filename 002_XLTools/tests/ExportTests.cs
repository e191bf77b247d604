/*
 * Checks the sheets the two export scripts produce. Print collects everything the export writes to
 * standard output during the call and splits it into rows. A sheet starts with its bracketed name
 * and a tab-separated header, then has one row per item with a blank row after each folder or
 * class, then footer rows with the count and the searched path. The helpers that convert between
 * column letters and numbers and build block addresses are checked for both scripts.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Xunit;
using XL.Tools.Data;
using XL.Tools.Reflection;
using XL.Tools.Reporting;
using XL.Tools.Scripts;

namespace XL.Tools.Tests
{
    public class ExportTests
    {
        /// <summary>
        /// Sheet names end with the current date, written as MM-dd-yy in parentheses.
        /// </summary>
        private static readonly string Today = " (" + DateTime.Today.ToString("MM-dd-yy") + ")";

        private static string[] Print(Action export)
        {
            // Carriage returns are removed so the split on '\n' works for either line ending.
            return TestKit.Output(export).Replace("\r", "").Split('\n');
        }

        [Fact]
        public void J8_PrintsTheFilesWithABlankRowBetweenFolders()
        {
            string root = TestKit.Tree("a.txt", "sub/b.txt");
            List<FileInfo> files = DirectoryInfoScript.DoWork(null, new DirectoryPathData { DirectoryPath = root });
            string[] sheet = Print(() => DirectoryInfoExportScript.DoWork(null, new object[] { files, root }));
            // The sheet is named after the searched folder's last path part, followed by the date.
            Assert.Equal("[Book1]" + Path.GetFileName(root) + Today, sheet[0]);
            Assert.Equal("Relative Path\tFile Name\tExtension\tModified\tSize", sheet[1]);
            Assert.StartsWith("a.txt\ta.txt\t.txt\t", sheet[2]);
            // The size is 5 because TestKit writes each file's relative path as its content, and
            // "a.txt" is five characters long.
            Assert.EndsWith("\t5", sheet[2]);
            // After each folder's files comes a blank row of four tabs, which is five empty cells.
            Assert.Equal("\t\t\t\t", sheet[3]);
            Assert.StartsWith("sub/b.txt\tb.txt\t", sheet[4]);
            Assert.Equal("\t\t\t\t", sheet[5]);
            Assert.Equal("File Count: 2\t\t\t\t", sheet[6]);
            Assert.Equal("Search Directory: " + root + "\t\t\t\t", sheet[7]);
            Assert.Equal("[Book1]Sheet2", sheet[8]);
        }

        [Fact]
        public void J8_ASheetNameExcelRefusesFallsBackToTheDatedDefault()
        {
            // The folder name is 36 characters long, more than the 31 that Excel allows for a
            // sheet name, so the name falls back to Directory Info plus the date.
            string root = Path.Combine(TestKit.Tree("a folder name far too long for a tab/a.txt"), "a folder name far too long for a tab");
            List<FileInfo> files = DirectoryInfoScript.DoWork(null, new DirectoryPathData { DirectoryPath = root });
            Assert.Equal("[Book1]Directory Info" + Today, Print(() => DirectoryInfoExportScript.DoWork(null, new object[] { files, root }))[0]);
        }

        [Fact]
        public void J9_PrintsTheMembersWithABlankRowBetweenClasses()
        {
            string path = typeof(ExportTests).Assembly.Location;
            // Only methods and nested types are included, which leaves Make and Corner's Turn,
            // each in its own class block.
            AssemblyPathData data = new AssemblyPathData { AssemblyPath = path, MemberTypesFilter = MemberTypes.Method | MemberTypes.NestedType };
            data.BindingFlagsFilter = BindingFlags.DeclaredOnly | BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public;
            data.NamespaceFilter.Add("XL.Tools.Tests.Sample");
            List<MemberInfoProbe> members = AssemblyInfoScript.DoWork(null, data);
            string[] sheet = Print(() => AssemblyInfoExportScript.DoWork(null, new object[] { members, path }));
            Assert.Equal(new[]
            {
                "[Book1]XLTools.Tests" + Today,
                "Member Name\tReturns\tGroup\tScope\tVisibility\tClass\tNamespace",
                "Shape.Make(Int32 sides, String name)\tFunc<Int32>\tMethod\tStatic\tPublic\tShape\tXL.Tools.Tests.Sample",
                "\t\t\t\t\t\t",
                "Shape+Corner.Turn()\tVoid\tMethod\tInstance\tPublic\tShape+Corner\tXL.Tools.Tests.Sample",
                "\t\t\t\t\t\t",
                "Member Count: 2\t\t\t\t\t\t",
                "Assembly Path: " + path + "\t\t\t\t\t\t",
            }, sheet.Take(8));
        }

        [Fact]
        public void AddressHelpers_ColumnLettersAndBlockAddresses()
        {
            // A 3-by-5 array placed at A2 ends at row 2+3-1 = 4 and column 1+5-1 = 5, which is E,
            // giving A2:E4.
            Assert.Equal("A2:E4", DirectoryInfoExportScript.ComputeExcelAddress("A", 2, new object[3, 5]));
            // Column letters count in base 26 with no zero digit: 26 is Z, 27 rolls over to AA, 52
            // is AZ and 53 is BA.
            Assert.Equal(new[] { "A", "Z", "AA", "AZ", "BA" }, new[] { 1, 26, 27, 52, 53 }.Select(DirectoryInfoExportScript.ConvertColumnNumberToLetter));
            // AB gives 1×26 + 2 = 28.
            Assert.Equal(28, DirectoryInfoExportScript.ConvertColumnLetterToNumber("AB"));
            Assert.Equal("tree", DirectoryInfoExportScript.GetDirectoryName(Path.Combine("tmp", "tree")));
            // One row of seven columns starting at B (column 2) ends at column 2+7-1 = 8, which is
            // H.
            Assert.Equal("B1:H1", AssemblyInfoExportScript.ComputeExcelAddress("B", 1, new object[1, 7]));
            Assert.Equal(new[] { "A", "Z", "AA", "AZ", "BA" }, new[] { 1, 26, 27, 52, 53 }.Select(AssemblyInfoExportScript.ConvertColumnNumberToLetter));
            Assert.Equal(28, AssemblyInfoExportScript.ConvertColumnLetterToNumber("AB"));
            Assert.Equal("Tools", AssemblyInfoExportScript.GetFileNameWithoutExtension(Path.Combine("x", "Tools.dll")));
        }
    }
}
