/*
 * Declares Win32 entry points from user32 and shell32, together with the structure and flag enum
 * that SHGetFileInfo fills and reads. SHGetFileInfo has two overloads: one takes a string path,
 * and the other takes an IntPtr that holds an item ID list when SHGFI_PIDL is among the flags.
 * SHGetSpecialFolderLocation produces such a list from a CSIDL value.
 */
#region Using statements

using System;
using System.Runtime.InteropServices;

#endregion

namespace XL.Tools.W32
{
	public static class PInvoke
	{
        /// <summary>
        /// CharSet.Auto picks the wide-character entry point on Unicode Windows.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr SendMessage(
            IntPtr hWnd /* This is the handle for the Window that is processing the message.*/,
            uint wMsg /* This is the message itself */,
            IntPtr wParam /* Optional data*/,
            IntPtr lParam /* Optional data*/);

        [DllImport("shell32.dll")]
        public static extern IntPtr SHGetFileInfo(
            IntPtr pszPath, 
            uint dwFileAttributes, 
            out SHFILEINFO psfi, 
            uint cbFileInfo, 
            SHGFI uFlags);

        [DllImport("shell32.dll")]
        public static extern IntPtr SHGetFileInfo(
            string pszPath,
            uint dwFileAttributes,
            out SHFILEINFO psfi,
            uint cbFileInfo,
            SHGFI uFlags);

        /// <summary>
        /// Returns an HRESULT, where zero means success; ppidl then holds a shell-allocated item ID
        /// list that the caller must free.
        /// </summary>
        [DllImport("shell32.dll")]
        public static extern int 
            SHGetSpecialFolderLocation(IntPtr hwndOwner, uint nFolder, ref IntPtr ppidl);
	}

    /// <summary>
    /// Field order and the fixed sizes 260 and 80 must match the native layout, and cbFileInfo is
    /// expected to be the marshaled size of this struct.
    /// </summary>
    public struct SHFILEINFO
    {
        public IntPtr hIcon;
        public int iIcon;
        public uint dwAttributes;

        [MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst = 260)]
        public string szDisplayName;

        [MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst = 80)]
        public string szTypeName;
    };

    /// <summary>
    /// Values combine with a bitwise OR; for example SHGFI_ICON | SHGFI_SMALLICON is 0x101.
    /// </summary>
    [Flags]
    public enum SHGFI
    {
        SHGFI_ADDOVERLAYS = 0x000000020,
        SHGFI_ATTR_SPECIFIED = 0x000020000,
        SHGFI_ATTRIBUTES = 0x000000800,
        SHGFI_DISPLAYNAME = 0x000000200,
        SHGFI_EXETYPE = 0x000002000,
        SHGFI_ICON = 0x000000100,
        SHGFI_ICONLOCATION = 0x000001000,
        /// <summary>
        /// Because this value is zero, it applies whenever SHGFI_SMALLICON is absent, and a bitwise
        /// test cannot detect it.
        /// </summary>
        SHGFI_LARGEICON = 0x000000000,
        SHGFI_LINKOVERLAY = 0x000008000,
        SHGFI_OPENICON = 0x000000002,
        SHGFI_OVERLAYINDEX = 0x000000040,
        SHGFI_PIDL = 0x000000008,
        SHGFI_SELECTED = 0x000010000,
        SHGFI_SHELLICONSIZE = 0x000000004,
        SHGFI_SMALLICON = 0x000000001,
        SHGFI_SYSICONINDEX = 0x000004000,
        SHGFI_TYPENAME = 0x000000400,
        SHGFI_USEFILEATTRIBUTES = 0x000000010
    }
}
