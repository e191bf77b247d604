/*
 * Holds display words for access levels, with Assembly shown as Internal and Family shown as
 * Protected.
 */
#region Using statements

using System.Reflection;

#endregion

namespace XL.Tools.Reflection
{
    public static class CodeAccess
    {
        public const string Assembly = "Internal";
        public const string Family = "Protected";
        public const string Private = "Private";
        public const string Public = "Public";
    }
}
