using System;
using System.Collections.Generic;
using System.IO;

namespace XL.Tools.IO
{
    /// <summary>
    /// A static class containing methods used for file system traversal.
    /// </summary>
    /// <example>
    /// // -------------------------------------------------------------------------------
    /// // 1.) Search an entire drive..
    /// 
    ///     const string path = @"c:\";
    ///     var files = FileSearch.GetFiles(path);
    /// </example>
    public static class FileSearch
    {
        /// <summary>
        /// Returns an enumerable collection of FileInfo objects.
        /// </summary>
        /// <param name="directory">The DirectoryInfo to be searched.</param>
        /// <returns>
        /// Returns an enumerable collection of FileInfo objects.  Subdirectories will be
        /// recursively searched and their matching files will be included in the results.
        /// </returns>
        /// <example>
        /// // -------------------------------------------------------------------------------
        /// // 1.) Search an entire drive..
        /// 
        ///     DirectoryInfo directory = new DirectoryInfo(@"c:\");
        ///     var files = FileSearch.GetFiles(directory);
        /// 
        /// // -------------------------------------------------------------------------------
        /// // 2.) Search the My Documents folder..
        /// 
        ///     string path = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        ///     var files = new FileSystemObject().GetFiles(path);
        /// </example>
        public static IEnumerable<FileInfo> GetFiles(DirectoryInfo directory)
        {
            // A new FileSystemObject is made on every call, so no search state is shared between
            // calls.
            FileSystemObject fsys = new FileSystemObject();
            // The result is returned as an enumerable, so a caller can consume files as they are
            // found; any exception may surface during enumeration rather than here.
            return fsys.GetFiles(directory);
        }

        /// <summary>
        /// Returns an enumerable collection of FileInfo objects.
        /// </summary>
        /// <param name="path">The file path to be searched.</param>
        /// <returns>
        /// Returns an enumerable collection of FileInfo objects.  Subdirectories will be
        /// recursively searched and their matching files will be included in the results.
        /// </returns>
        /// <example>
        /// // -------------------------------------------------------------------------------
        /// // 1.) Search an entire drive..
        /// 
        ///     string path = @"c:\";
        ///     var files = new FileSystemObject().GetFiles(path);
        /// 
        /// // -------------------------------------------------------------------------------
        /// // 2.) Search the My Documents folder..
        /// 
        ///     string path = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        ///     var files = new FileSystemObject().GetFiles(path);
        /// </example>
        public static IEnumerable<FileInfo> GetFiles(string path)
        {
            // The string overload works like the DirectoryInfo overload, leaving the path
            // interpretation to FileSystemObject.
            FileSystemObject fsys = new FileSystemObject();
            return fsys.GetFiles(path);
        }
    }
}
