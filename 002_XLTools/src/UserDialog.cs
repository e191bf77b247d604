/*
 * Lets the user choose an assembly or directory path in a modal dialog that starts filled with the
 * last choice kept in application settings. Each method deserializes its setting, shows the dialog
 * and disposes it. On OK it serializes the dialog's data back into the setting and returns that
 * data. Any other result returns null and leaves the setting as it was.
 */
using System.Windows.Forms;
using XL.Tools.Data;
using XL.Tools.Properties;
using XL.Tools.Forms;

using Settings = XL.Tools.Properties.Settings;

namespace XL.Tools
{
    public static class UserDialog
    {
        /// <summary>
        /// Writes through this field stay in memory until Program.Main calls Settings.Default.Save
        /// after the main form closes.
        /// </summary>
        static readonly Settings Settings = Settings.Default;

        #region GetAssemblyPathFromUser

        public static AssemblyPathData GetAssemblyPathFromUser()
        {
            string serializedData = Settings.AssemblyPathData;
            AssemblyPathData configuration =
                AssemblyPathData.Deserialize(serializedData);

            AssemblyPathDialog dialog =
                new AssemblyPathDialog(configuration);

            DialogResult result = dialog.ShowDialog();
            dialog.Dispose();

            // Cancel or closing the dialog returns null, so callers must check for null before
            // using the result.
            if (result != DialogResult.OK)
                return null;

            AssemblyPathData data = dialog.AssemblyPathData;

            Settings.AssemblyPathData =
                AssemblyPathData.Serialize(data);

            return data;
        }

        #endregion

        #region GetDirectoryPathFromUser

        public static DirectoryPathData GetDirectoryPathFromUser()
        {
            string serializedData = Settings.DirectoryPathData;
            DirectoryPathData configuration =
                DirectoryPathData.Deserialize(serializedData);

            DirectoryPathDialog dialog =
                new DirectoryPathDialog(configuration);

            DialogResult result = dialog.ShowDialog();
            dialog.Dispose();

            // Same rule as the assembly path: anything but OK returns null and skips the settings
            // write.
            if (result != DialogResult.OK)
                return null;

            DirectoryPathData data = dialog.DirectoryPathData;

            Settings.DirectoryPathData =
                DirectoryPathData.Serialize(data);

            return data;
        }

        #endregion
    }
}
