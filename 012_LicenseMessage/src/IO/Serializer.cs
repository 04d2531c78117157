/*
 * Wraps XmlSerializer to turn a public type into XML and back. The overloads for files, byte
 * arrays and strings all lead into the Stream-based Save and Load. A new XmlSerializer is built on
 * every call.
 */
using System.IO;
using System.Xml;
using System.Xml.Serialization;


namespace License.Message.IO
{
    public static class Serializer 
    {
        public static void Save<T>(T o, string fileName)
        {
            // FileMode.Create replaces any existing file at this path.
            using (FileStream fs = File.Open(fileName, FileMode.Create))
            {
                Save<T>(o, fs);
            }
        }
        public static void Save<T>(T o, Stream stream)
        {
            XmlSerializer ser = GetSerializer<T>();
            ser.Serialize(stream, o);
        }
        public static byte[] Save<T>(T o)
        {
            using (MemoryStream mem = new MemoryStream())
            {
                Save<T>(o, mem);
                return mem.ToArray();
            }
        }
        /// <summary>
        /// Serializes to bytes first and then decodes them with the given encoding. The matching
        /// Load must encode with the same encoding for the text to round-trip.
        /// </summary>
        public static string Save<T>(T o, System.Text.Encoding encoding)
        {
            return encoding.GetString(Save<T>(o));
        }
        /// <summary>
        /// Reads from the stream's current position and leaves the stream open; the caller owns it
        /// and must dispose it.
        /// </summary>
        public static T Load<T>(Stream stream)
        {
            XmlSerializer ser = GetSerializer<T>();
            return (T)ser.Deserialize(stream);
        }
        public static T Load<T>(System.IO.FileInfo file)
        {
            using (FileStream file1 = file.Open(FileMode.Open))
            {
                return Load<T>(file1);
            }
        }
        public static T Load<T>(byte[] data)
        {
            using (MemoryStream s = new MemoryStream(data))
            {
                return Load<T>(s);
            }
        }
        /// <summary>
        /// Uses ASCII, which matches the text that the ToString methods produce.
        /// </summary>
        public static T Load<T>(string data)
        {
            return Load<T>(System.Text.Encoding.ASCII.GetBytes(data));
        }

        public static T Load<T>(string data, System.Text.Encoding encoding)
        {
            return Load<T>(encoding.GetBytes(data));
        }
        public static T Load<T>(XmlDocument doc)
        {
            return Load<T>(doc.OuterXml);
        }

        private static XmlSerializer GetSerializer<T>()
        {

            return new XmlSerializer(typeof(T));
        }

    }
}
