/*
 * Lazily walks a directory tree depth-first using an explicit stack, yielding each directory's
 * files before descending into its subdirectories. Any directory that cannot be read is recorded
 * in Errors instead of stopping the walk.
 */
using System.IO;
using System;

namespace XL.Tools.IO {
    using System.Collections.Generic;
    public class FileSystemObject {
        public IEnumerable<FileInfo> GetFiles(DirectoryInfo directory) {
            // As an iterator, this resets the log only on the first MoveNext, not when GetFiles is
            // called, so Errors shows the previous walk until enumeration starts.
            myErrorLog = new List<Exception>();
            var stack = new Stack<DirectoryInfo>();
            stack.Push(directory);
            while (stack.Count > 0) {
                var dir = stack.Pop();
                DirectoryInfo[] directories;
                FileInfo[] files;
                try {
                    directories = dir.GetDirectories();
                    // Subdirectories are sorted descending so the stack pops them in ascending
                    // order: children b, a, c are pushed as c, b, a, and a is visited first.
                    Array.Sort(directories, delegate (DirectoryInfo x, DirectoryInfo y) {
                        return string.Compare(y.Name, x.Name);
                    });
                    files = dir.GetFiles();
                    
                    Array.Sort(files, delegate (FileInfo x, FileInfo y) {
                        return string.Compare(x.Name, y.Name);
                    });
                } catch (Exception xcp) {
                    xcp.Source = dir.Name;
                    myErrorLog.Add(xcp);
                    // A failure in either listing skips the whole directory, its files included; a
                    // missing start directory yields nothing and leaves one error.
                    continue;
                }
                //--------------------

                for (int i = 0; i < directories.Length; i++) {
                    stack.Push(directories[i]);
                }

                for (int i = 0; i < files.Length; i++) {
                    yield return files[i];
                }
            }
        }

        public IEnumerable<FileInfo> GetFiles(string path) { return GetFiles(new DirectoryInfo(path)); }
        public List<Exception> Errors { get { return myErrorLog; } }

        private List<Exception> myErrorLog = new List<Exception>();
	}
}
