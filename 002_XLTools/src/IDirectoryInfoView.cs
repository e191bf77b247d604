/*
 * Declares the same callback set as the assembly view, but over FileInfo items taken from a
 * directory path.
 */
using System;

using System.Collections.Generic;
using System.IO;

namespace XL.Tools
{
    public interface IDirectoryInfoView
    {
        void DisplayItem(FileInfo file);

        void InitializeView(string path);

        void ScriptCompleted(List<FileInfo> results);

        void ScriptFailed(Exception error);
    }
}
