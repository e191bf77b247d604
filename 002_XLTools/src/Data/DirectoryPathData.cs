using System;
using System.Collections.Generic;
using XL.Tools.IO;

namespace XL.Tools.Data
{
    /// <summary>
    /// Defines a set of properties used to retrieve files located in and under
    /// a directory.
    /// </summary>
    [Serializable]
    public class DirectoryPathData
    {
        private string myDirectoryPath = string.Empty;
        private List<FileFilter> myDirectoryNameFilters = new List<FileFilter>();
        private List<FileFilter> myFileNameFilters = new List<FileFilter>();
        private List<FileFilter> myFileExtensionFilters = new List<FileFilter>();

        public DirectoryPathData()
        {
        }

        public string DirectoryPath
        {
            get { return myDirectoryPath; }
            // A null assignment is stored as an empty string, so DirectoryInfo always gets a
            // string rather than null.
            set { myDirectoryPath = value == null ? string.Empty : value; }
        }

        /// <summary>
        /// All four flags default to false: hidden and system files and files without an extension
        /// are kept, and matching is exact, case-insensitive and on the whole text.
        /// </summary>
        public bool ExcludeHiddenOrSystemFiles { get; set; }
        public bool ExcludeFilesWithoutExtensions { get; set; }
        public bool AllowPartialMatch { get; set; }
        public bool MatchStartOfText { get; set; }

        /// <summary>
        /// Gets the directory name filter list.
        /// </summary>
        public List<FileFilter> DirectoryNameFilters
        {
            // The list has no setter, so XmlSerializer adds saved filters to this same list in
            // place, and the XML keeps the filter order.
            get { return myDirectoryNameFilters; }
        }

        /// <summary>
        /// Gets the file name filter list.
        /// </summary>
        public List<FileFilter> FileNameFilters
        {
            get { return myFileNameFilters; }
        }

        /// <summary>
        /// Gets the file extension filter list.
        /// </summary>
        public List<FileFilter> FileExtensionFilters
        {
            get { return myFileExtensionFilters; }
        }

        // =============================================================================================

        #region Serializer...

        /// <summary>
        /// Serializes the <see cref="DirectoryPathData"/> instance argument
        /// to an xml string
        /// </summary>
        /// <param name="data">The DirectoryPathData instance to be serialized.</param>
        /// <returns>
        /// Returns the xml string representation of the DirectoryPathData instance
        /// argument.
        /// </returns>
        public static string Serialize(DirectoryPathData data)
        {
            string xml = string.Empty;

            // The serializer is built from the runtime type. A null argument throws here instead
            // of returning empty text.
            System.Xml.Serialization.XmlSerializer serializer =
                new System.Xml.Serialization.XmlSerializer(data.GetType());

            using (System.IO.StringWriter stream = new System.IO.StringWriter())
            {
                serializer.Serialize(stream, data);
                stream.Flush();
                // The text is read before the writer is disposed, so it holds the whole document.
                xml = stream.ToString();
            }

            return xml;
        }

        /// <summary>
        /// Deserializes the xml string argument to an <see cref="DirectoryPathData"/>
        /// instance.  If the xml string cannot be deserialized then the method
        /// returns a new DirectoryPathData instance with default values.
        /// </summary>
        /// <param name="xml">The xml string to deserialize.</param>
        /// <returns>
        /// Returns an <see cref="DirectoryPathData"/> instance synthesized from the
        /// xml string argument.  If the xml string cannot be deserialized then the
        /// method returns a new DirectoryPathData instance with default values.
        /// </returns>
        public static DirectoryPathData Deserialize(string xml)
        {
            // If reading fails, this default instance is returned, with an empty path and no
            // filters.
            DirectoryPathData data = new DirectoryPathData();

            System.Xml.Serialization.XmlSerializer serializer =
                new System.Xml.Serialization.XmlSerializer(data.GetType());

            try
            {
                // A null string makes StringReader throw, and the catch below turns that into the
                // default instance too.
                using (System.IO.StringReader stream = new System.IO.StringReader(xml))
                {
                    // Malformed or foreign XML throws and leaves the default instance in place.
                    data = (DirectoryPathData)serializer.Deserialize(stream);
                }
            }
            catch (Exception)
            {
                // If an exception occurs return a new data object.
            }

            return data;
        }

        #endregion

    }
}
