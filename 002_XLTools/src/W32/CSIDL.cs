/*
 * Integer identifiers for Windows shell special folders, in the form that
 * SHGetSpecialFolderLocation takes as its nFolder argument.
 */
#region Using statements


#endregion

namespace XL.Tools.W32
{
    public static class CSIDL
    {
        /// <summary>
        /// The values are hexadecimal and not contiguous; for example 0x000c to 0x000f and 0x001c
        /// have no entry here.
        /// </summary>
        public const int DESKTOP              = 0x0000;
        public const int INTERNET             = 0x0001;
        public const int PROGRAMS             = 0x0002;
        public const int CONTROLS             = 0x0003;
        public const int PRINTERS             = 0x0004;
        public const int PERSONAL             = 0x0005;
        public const int FAVORITES            = 0x0006;
        public const int STARTUP              = 0x0007;
        public const int RECENT               = 0x0008;
        public const int SENDTO               = 0x0009;
        public const int BITBUCKET            = 0x000a;
        public const int STARTMENU            = 0x000b;
        /// <summary>
        /// DESKTOPDIRECTORY is the file-system folder behind the desktop, while DESKTOP is the
        /// virtual root of the shell namespace.
        /// </summary>
        public const int DESKTOPDIRECTORY     = 0x0010;
        public const int DRIVES               = 0x0011;
        public const int NETWORK              = 0x0012;
        public const int NETHOOD              = 0x0013;
        public const int FONTS                = 0x0014;
        public const int TEMPLATES            = 0x0015;
        /// <summary>
        /// COMMON_ entries refer to the all-users folders, as opposed to the per-user folders of
        /// the same name.
        /// </summary>
        public const int COMMON_STARTMENU     = 0x0016;
        public const int COMMON_PROGRAMS      = 0x0017;
        public const int COMMON_STARTUP       = 0x0018;
        public const int COMMON_DESKTOPDIRECTORY  = 0x0019;
        public const int APPDATA              = 0x001a;
        public const int PRINTHOOD            = 0x001b;
        public const int ALTSTARTUP           = 0x001d;
        public const int COMMON_ALTSTARTUP    = 0x001e;
        public const int COMMON_FAVORITES     = 0x001f;

        /// <summary>
        /// These three refer to the browser cache, cookie and history folders.
        /// </summary>
        public const int INTERNET_CACHE       = 0x0020;
        public const int COOKIES              = 0x0021;
        public const int HISTORY              = 0x0022;
    }
}
