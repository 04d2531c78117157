namespace IcParaflex.Addin.Configuration
{
    #region

    using System.IO;
    using System.Xml.Serialization;

    #endregion

    /// <summary>
    /// Writes and reads the configuration classes as XML files, one element per public property.
    /// </summary>
    public static class Serializer
    {
        /// <summary>
        /// Creates the file, or overwrites it when it exists.
        /// </summary>
        public static void Save<T>(T value, string fileName)
        {
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
            using (FileStream fileStream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
            {
                xmlSerializer.Serialize(fileStream, value);
            }
        }

        public static T Load<T>(string fileName)
        {
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
            using (FileStream fileStream = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite))
            {
                return (T)xmlSerializer.Deserialize(fileStream);
            }
        }

        /// <summary>
        /// Opens the file for reading only, so a read-only file or one another program holds open
        /// can still be read.
        /// </summary>
        public static T LoadReadOnly<T>(string fileName)
        {
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
            using (FileStream fileStream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                return (T)xmlSerializer.Deserialize(fileStream);
            }
        }
    }
}
