using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace XL.Tools.W32
{
	/// <summary>
	/// Support for closed source components like .NET does not
	/// include functionality to retrieve computer resources
	/// and files from the systems image list.
	/// </summary>
	public static class SystemImage
	{
		/// <summary>
		/// <para>
		/// Retrieves the icon index for a specified file.
		/// </para>
		/// </summary>
		public static int GetIconIndex(string path)
		{
			const int FILE_ATTRIBUTE_NORMAL	= 128;

			uint fileAttributes		= FILE_ATTRIBUTE_NORMAL;
			string pathname			= path;
			uint shellAttributes	= (uint)Marshal.SizeOf(typeof(SHFILEINFO));
			SHFILEINFO fileinfo		= new SHFILEINFO();
			SHGFI flags				= SHGFI.SHGFI_SMALLICON | SHGFI.SHGFI_SYSICONINDEX;
			IntPtr result			= PInvoke.SHGetFileInfo(pathname, fileAttributes, out fileinfo, shellAttributes, flags);

			if (result == IntPtr.Zero)
			{
				// A zero return from SHGetFileInfo means the call failed.
				throw new Exception("Error retrieving icon index for " + path);
			}
			return fileinfo.iIcon;
		}

		/// <summary>
		/// <para>
		/// Retrieves the icon index for a specified file extensions such as .png, .jpg.
		/// </para>
		/// </summary>
		public static int GetIconIndexFileExtension(string extension)
		{
			const int FILE_ATTRIBUTE_NORMAL	= 128;

			uint fileAttributes		= FILE_ATTRIBUTE_NORMAL;
			string pathname			= extension;
			uint shellAttributes	= (uint)Marshal.SizeOf(typeof(SHFILEINFO));
			SHFILEINFO fileinfo		= new SHFILEINFO();
			// SHGFI_USEFILEATTRIBUTES makes the shell look up the icon from the extension, so the
			// file does not need to exist.
			SHGFI flags				= (SHGFI.SHGFI_SMALLICON) | SHGFI.SHGFI_SYSICONINDEX | SHGFI.SHGFI_USEFILEATTRIBUTES;
			IntPtr result			= PInvoke.SHGetFileInfo(pathname, fileAttributes, out fileinfo, shellAttributes, flags);

			if (result == IntPtr.Zero)
			{
				throw new Exception("Error retrieving icon index for " + extension);
			}
			return fileinfo.iIcon;
		}

		/// <summary>
		/// <para>
		/// Retrieves the icon index for a specified special folder such as the Internet.
		/// </para>
		/// </summary>
		public static int GetIconIndexSpecialFolder(int CSIDL)
		{
			IntPtr zero				= IntPtr.Zero;
			uint folder				= (uint)CSIDL;
			IntPtr itemIDList		= IntPtr.Zero;
			int hr					= PInvoke.SHGetSpecialFolderLocation(zero, folder, ref itemIDList);

			if (hr != 0)
			{
				// Throws on a failing HRESULT, before any ID list needs freeing.
				Marshal.ThrowExceptionForHR(hr);
			}
			// The item ID list is passed in place of a path because of SHGFI_PIDL.
			IntPtr pszPath			= itemIDList;
			uint fileAttributes				= 0;
			SHFILEINFO fileinfo		= new SHFILEINFO();
			uint shellAttributes	= (uint)Marshal.SizeOf(typeof(SHFILEINFO));
			SHGFI flags				= (SHGFI.SHGFI_PIDL | SHGFI.SHGFI_SMALLICON | SHGFI.SHGFI_SYSICONINDEX);
			IntPtr result			= PInvoke.SHGetFileInfo(pszPath, fileAttributes, out fileinfo, shellAttributes, flags);

			if (result == IntPtr.Zero)
			{
				// This throw returns before the item ID list below is freed.
				throw new Exception("Error retrieving icon index for a special folder.");
			}
			if (!pszPath.Equals(IntPtr.Zero))
			{
				Marshal.FreeCoTaskMem(pszPath);
			}
			return fileinfo.iIcon;
		}

		/// <summary>
		/// Returns the system image list for small icons
		/// </summary>
		public static IntPtr GetSystemImageList()
		{
			const int FILE_ATTRIBUTE_NORMAL	= 128;
			string pathname			= "*.exe";  // just need an extension
			uint fileAttributes		= FILE_ATTRIBUTE_NORMAL;
			uint shellAttributes	= (uint)Marshal.SizeOf(typeof(SHFILEINFO));
			SHFILEINFO fileinfo		= new SHFILEINFO();
			SHGFI flags				= (SHGFI.SHGFI_SMALLICON |
				SHGFI.SHGFI_SYSICONINDEX |
				SHGFI.SHGFI_USEFILEATTRIBUTES);

			// With SHGFI_SYSICONINDEX, the non-zero return value is the handle of the system image
			// list, not a success flag.
			IntPtr result = PInvoke.SHGetFileInfo(pathname, fileAttributes, out fileinfo, shellAttributes, flags);

			if (result == IntPtr.Zero)
			{
				throw new Exception("Error retrieving the system image list.");
			}
			return result;
		}

		/// <summary>
		/// <para>
		/// Assigns the system image list to the specified List view control's SmallImageList property.
		/// </para>
		/// </summary>
		public static void SetImageList(ListView control)
		{
			const int LVM_FIRST		= 0x1000;
			int message				= LVM_FIRST + 3; // LVM_SETIMAGELIST
			// Small image list for the list view.
			uint wParam				= 1;	// LVSIL_SMALL
			IntPtr list				= control.Handle;
			IntPtr lParam			= GetSystemImageList();

			PInvoke.SendMessage(list, (uint)message, (IntPtr)wParam, lParam);
		}

		/// <summary>
		/// <para>
		/// Assigns the system image list to the specified Tree view control's ImageList property.
		/// </para>
		/// </summary>
		public static void SetImageList(TreeView control)
		{
			const int TV_FIRST		= 0x1100;       // TreeView messages
			int message				= TV_FIRST + 9; // TVM_SETIMAGELIST
			// Zero selects the normal image list of the tree view.
			uint wParam				= 0;
			IntPtr list				= control.Handle;
			IntPtr lParam			= GetSystemImageList();

			PInvoke.SendMessage(list, (uint)message, (IntPtr)wParam, lParam);
		}
	}
}
