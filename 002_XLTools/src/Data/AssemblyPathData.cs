using System;
using System.Collections.Generic;
using System.Reflection;

namespace XL.Tools.Data
{
    /// <summary>
    /// Defines a set of properties used to retrieve members from a loaded assembly.
    /// </summary>
    [Serializable]
    public class AssemblyPathData
    {
        private string myAssemblyPath = string.Empty;
        private List<string> myNamespaceFilter = new List<string>();

        /// <summary>
        /// Initializes a new instance of the <see cref="AssemblyPathData"/>
        /// class.  Clears the MemberTypesFilter property.
        /// </summary>
        public AssemblyPathData()
        {
            // Zero means no member kind passes a flags test until a caller or deserialized XML
            // sets this property.
            MemberTypesFilter = 0;
        }

        /// <summary>
        /// Represents the assembly file path.  This value is never null.
        /// </summary>
        public string AssemblyPath
        {
            get { return myAssemblyPath; }
            // A null assignment is stored as an empty string, so readers never need a null check.
            set { myAssemblyPath = value == null ? string.Empty : value; }
        }

        /// <summary>
        /// Represents the reflection binding attributes used for member filtering.
        /// </summary>
        public BindingFlags BindingFlagsFilter { get; set; }

        /// <summary>
        /// Represents the reflection member types used for member filtering.
        /// </summary>
        public MemberTypes MemberTypesFilter { get; set; }

        /// <summary>
        /// Represents the namespaces used for member filtering.
        /// </summary>
        public List<string> NamespaceFilter
        {
            // The list has no setter, so XmlSerializer fills this same list in place on
            // deserialization, and callers edit it directly.
            get { return myNamespaceFilter; }
        }

        // =============================================================================================

        #region Serializer...

        /// <summary>
        /// Serializes the <see cref="AssemblyPathData"/> instance argument
        /// to an xml string
        /// </summary>
        /// <param name="data">The AssemblyPathData instance to be serialized.</param>
        /// <returns>
        /// Returns the xml string representation of the AssemblyPathData instance
        /// argument.
        /// </returns>
        public static string Serialize(AssemblyPathData data)
        {
            string xml = string.Empty;

            // The serializer is built from the runtime type, so a derived instance writes its own
            // members. A null argument throws here.
            System.Xml.Serialization.XmlSerializer serializer =
                new System.Xml.Serialization.XmlSerializer(data.GetType());

            using (System.IO.StringWriter stream = new System.IO.StringWriter())
            {
                serializer.Serialize(stream, data);
                // The flush is for safety; ToString already returns everything written to the
                // StringWriter.
                stream.Flush();
                xml = stream.ToString();
            }

            return xml;
        }

        /// <summary>
        /// Deserializes the xml string argument to an <see cref="AssemblyPathData"/>
        /// instance.  If the xml string cannot be deserialized then the method
        /// returns a new AssemblyPathData instance with default values.
        /// </summary>
        /// <param name="xml">The xml string to deserialize.</param>
        /// <returns>
        /// Returns an <see cref="AssemblyPathData"/> instance synthesized from the
        /// xml string argument.  If the xml string cannot be deserialized then the
        /// method returns a new AssemblyPathData instance with default values.
        /// </returns>
        public static AssemblyPathData Deserialize(string xml)
        {
            // This default instance is what gets returned when the XML cannot be read, so callers
            // always receive a usable object.
            AssemblyPathData data = new AssemblyPathData();

            System.Xml.Serialization.XmlSerializer serializer =
                new System.Xml.Serialization.XmlSerializer(data.GetType());

            try
            {
                // A null string makes the StringReader constructor throw, and the catch below
                // turns that into the default instance too.
                using (System.IO.StringReader stream = new System.IO.StringReader(xml))
                {
                    // Malformed XML or a root element of another type throws and leaves the
                    // default instance in place.
                    data = (AssemblyPathData)serializer.Deserialize(stream);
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
