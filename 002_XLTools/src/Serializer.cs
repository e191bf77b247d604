using System;
using System.Xml.Serialization;
using System.IO;

namespace XL.Tools
{
    // ============================================================================================
    // Serializer Class
    // --------------------------------------------------------------------------------------------
    /// <summary>
    /// A serializer class.
    /// </summary>
    /// <example>
    /// 
    /// string xml = Serializer.Serialize(obj);
    /// Employee emp = Serializer.Deserialize(xml, typeof(Employee)) as Employee;
    /// </example>
    /// 
    public static class Serializer
    {
        /// <summary>
        /// Serializes an object to an xml string.
        /// </summary>
        /// <param name="obj">The object to be serialized.</param>
        /// <returns>
        /// Returns an xml string representing the serialized form of the object argument.
        /// </returns>
        /// <example>
        /// // 1.) Use the Serializer to create an xml string..
        /// 
        ///   string xml = Serializer.Serialize(obj);
        /// </example>
        public static string Serialize(object obj)
        {
            // The serializer is built from the runtime type. A null object throws a
            // NullReferenceException here.
            XmlSerializer serializer = new XmlSerializer(obj.GetType());

            using (StringWriter stream = new StringWriter())
            {
                serializer.Serialize(stream, obj);
                stream.Flush();
                // The string is read before the writer is disposed, so the returned text is
                // complete.
                return stream.ToString();
            }
        }

        /// <summary>
        /// Deserializes an xml string to an object.
        /// </summary>
        /// <param name="xml">The xml string representing a serialized object.</param>
        /// <returns>
        /// Returns an instance of the type represented by the unserialized object.
        /// </returns>
        public static object Deserialize(string xml, Type type)
        {
            // The type must have a public parameterless constructor, or the XmlSerializer
            // constructor throws.
            XmlSerializer serializer = new XmlSerializer(type);

            using (StringReader stream = new StringReader(xml))
            {
                // No exception is caught here; malformed XML throws InvalidOperationException,
                // unlike the data classes, which fall back to defaults.
                return serializer.Deserialize(stream);
            }
        }
    }

    // ============================================================================================
    // Serializer Class
    // --------------------------------------------------------------------------------------------
    /// <summary>
    /// A serializer class.
    /// </summary>
    /// <typeparam name="T">The object type to be serialized or deserialized.</typeparam>
    /// <example>
    /// 
    /// // 1.) Use the Serializer to create both the xml string representation and
    /// //     the rehydrated object..
    /// 
    ///   Serializer'lt'Employee' serializer = new Serializer'lt'Employee'();
    ///   Employee emp = new Employee(null, "First", "Last");
    ///   emp.Salary = 38995.25;
    /// 
    ///   MessageBox.Show("Orignal Employee...\n\n" + emp.ToString());
    /// 
    ///   string xml = serializer.Serialize(emp);
    /// 
    ///   emp = serializer.Deserialize(xml);
    ///   MessageBox.Show("Rehydrated Employee...\n\n" + emp.ToString());
    /// </example>
    /// 
    public class Serializer<T>
    {
        /// <summary>
        /// Serializes an object to an xml string.
        /// </summary>
        /// <param name="obj">The object to be serialized.</param>
        /// <returns>
        /// Returns an xml string representing the serialized form of the object argument.
        /// </returns>
        public string Serialize(object obj)
        {
            // Serialization uses typeof(T), not the argument's runtime type, so an object that is
            // not a T, or an unregistered subtype of T, makes Serialize throw.
            XmlSerializer serializer = new XmlSerializer(typeof(T));

            using (StringWriter stream = new StringWriter())
            {
                serializer.Serialize(stream, obj);
                stream.Flush();
                return stream.ToString();
            }
        }

        /// <summary>
        /// Deserializes an xml string to an object.
        /// </summary>
        /// <param name="xml">The xml string representing a serialized object.</param>
        /// <returns>
        /// Returns an instance of the unserialized object.
        /// </returns>
        public T Deserialize(string xml)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(T));

            using (StringReader stream = new StringReader(xml))
            {
                // The cast cannot fail for a well-formed document, because the serializer only
                // produces T.
                return (T)serializer.Deserialize(stream);
            }
        }
    }
    // ============================================================================================
}
