/*
 * Holds two static pairs, each a source path with its results: member probes for an assembly and
 * file entries for a directory.
 */
using System.Collections.Generic;
using System.IO;

using XL.Tools.Reflection;

namespace XL.Tools.Data
{
    public static class ScriptResults 
    {
        public static string AssemblyInfoAssemblyPath;
        public static List<MemberInfoProbe> AssemblyInfoScriptResults;

        public static string DirectoryInfoDirectoryPath;
        public static List<FileInfo> DirectoryInfoScriptResults;
    }
}
