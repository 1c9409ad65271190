/*
 * Loads a T from an XML file and saves one back, both through DataContractSerializer; loading
 * opens the file read-only and lets other readers share it, while saving creates or overwrites the
 * file at path.
 */
using System.IO;
using System.Runtime.Serialization;
using System.Xml;

namespace Utilities
{
    /// <summary>
    /// Reads and writes the settings files as data-contract XML; a malformed file throws
    /// SerializationException.
    /// </summary>
    public static class SerializerExtensions
    {
        /// <summary>
        /// One settings object, shared by every Serialize call, makes the written XML indented.
        /// </summary>
        private static readonly XmlWriterSettings WriterSettings = new XmlWriterSettings { Indent = true };

        public static T Deserialize<T>(string path)
        {
            using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                return (T)new DataContractSerializer(typeof(T)).ReadObject(stream);
            }
        }

        public static void Serialize<T>(this T obj, string path)
        {
            using (XmlWriter writer = XmlWriter.Create(path, WriterSettings))
            {
                new DataContractSerializer(typeof(T)).WriteObject(writer, obj);
            }
        }
    }
}
