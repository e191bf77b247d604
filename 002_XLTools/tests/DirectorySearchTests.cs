/*
 * Tests the directory search: the file walk, text matching, the include and exclude rules, and the
 * hidden-file, no-extension and folder-name options. Names runs DirectoryInfoScript.DoWork and
 * removes the root and the separator after it from each full path, so results compare as relative
 * paths written with '/'.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;
using XL.Tools.Data;
using XL.Tools.IO;
using XL.Tools.Scripts;

namespace XL.Tools.Tests
{
    public class DirectorySearchTests
    {
        private static List<string> Names(DirectoryPathData data)
        {
            return DirectoryInfoScript.DoWork(null, data).Select(f => f.FullName.Substring(data.DirectoryPath.Length + 1)).ToList();
        }

        [Fact]
        public void J3_FindsEveryMatchingFileUnderTheFolder()
        {
            string root = TestKit.Tree("b.txt", "a.cs", "sub/c.txt", "sub/deep/d", "sub/deep/e.txt");
            DirectoryPathData data = new DirectoryPathData { DirectoryPath = root };
            data.FileExtensionFilters.Add(new FileFilter(FilterBy.Extension, ".txt"));
            // Only .txt files are kept, because a.cs has another extension and d has none. Files
            // directly under the root come before those in subfolders.
            Assert.Equal(new[] { "b.txt", "sub/c.txt", "sub/deep/e.txt" }, Names(data));
        }

        [Fact]
        public void FileSystemObject_ListsFilesByNameThenSubfoldersInOrder()
        {
            string root = TestKit.Tree("b.txt", "a.txt", "z/1.txt", "m/2.txt", "m/n/3.txt");
            // a.txt comes before b.txt even though it was created later. m comes before z, and m's
            // own file comes before its subfolder n.
            Assert.Equal(new[] { "a.txt", "b.txt", "m/2.txt", "m/n/3.txt", "z/1.txt" },
                new FileSystemObject().GetFiles(root).Select(f => f.FullName.Substring(root.Length + 1)));
        }

        [Fact]
        public void IsMatch_WholeTextPartialOrStartOfText()
        {
            // The arguments are text, filter, partial and start of text. A whole-text match
            // ignores case. With partial on, the filter may occur anywhere in the text. With start
            // of text also on, the text must begin with it.
            Assert.True(DirectoryInfoScript.IsMatch("Readme.TXT", "readme.txt", false, false));
            Assert.False(DirectoryInfoScript.IsMatch("readme.txt", "readme", false, false));
            Assert.True(DirectoryInfoScript.IsMatch("my readme.txt", "README", true, false));
            Assert.False(DirectoryInfoScript.IsMatch("my readme.txt", "readme", true, true));
            Assert.True(DirectoryInfoScript.IsMatch("readme.txt", "READ", true, true));
        }

        [Fact]
        public void EvaluateFilters_ExclusionWinsAndOneInclusionSuffices()
        {
            var include = new FileFilter(FilterBy.FileName, "a.txt");
            var exclude = new FileFilter(FilterBy.FileName, "a.txt", true, true);
            var disabled = new FileFilter(FilterBy.FileName, "b.txt", false, false);
            var other = new FileFilter(FilterBy.FileName, "c.txt");
            // A matching exclusion rejects the file even though an inclusion matches it too.
            Assert.False(DirectoryInfoScript.EvaluateFilters("a.txt", new List<FileFilter> { include, exclude }, false, false));
            Assert.True(DirectoryInfoScript.EvaluateFilters("a.txt", new List<FileFilter> { other, include }, false, false));
            // A disabled filter counts for nothing. Here the only enabled filter is a non-matching
            // inclusion, so the file is rejected.
            Assert.False(DirectoryInfoScript.EvaluateFilters("b.txt", new List<FileFilter> { other, disabled }, false, false));
            // No enabled inclusion filter is present, only a non-matching exclusion, so the file
            // passes.
            Assert.True(DirectoryInfoScript.EvaluateFilters("b.txt", new List<FileFilter> { exclude, disabled }, false, false));
        }

        [Fact]
        public void Options_DropHiddenFilesFilesWithoutExtensionAndOtherFolders()
        {
            string root = TestKit.Tree("keep.txt", ".hidden", "noext", "skip/x.txt", "docs/y.txt");
            // .NET on Unix marks a file whose name starts with a dot as hidden, so .hidden is
            // dropped by the hidden option, and noext is dropped by the extension option.
            File.SetAttributes(Path.Combine(root, "keep.txt"), FileAttributes.Normal);
            DirectoryPathData data = new DirectoryPathData { DirectoryPath = root, ExcludeHiddenOrSystemFiles = true, ExcludeFilesWithoutExtensions = true };
            Assert.Equal(new[] { "keep.txt", "docs/y.txt", "skip/x.txt" }, Names(data));
            data.AllowPartialMatch = true;
            // With partial matching on, this enabled exclusion drops every file under the skip
            // folder.
            data.DirectoryNameFilters.Add(new FileFilter(FilterBy.DirectoryName, "skip", true, true));
            Assert.Equal(new[] { "keep.txt", "docs/y.txt" }, Names(data));
        }
    }
}
