namespace IcParaflex.Addin.Configuration
{
    #region

    using System;
    using System.IO;
    using System.Reflection;

    #endregion

    /// <summary>
    /// Where the add-in keeps its configuration files. The folder is read from
    /// ConfigurationLocation.xml beside the add-in assembly; without that file it is
    /// IcParaflex in the user's application data folder.
    /// </summary>
    [Serializable]
    public class ConfigurationLocation
    {
        #region Private members

        private string m_ConfigurationFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "IcParaflex");

        #endregion Private members

        #region Properties

        public string ConfigurationFolder
        {
            get
            {
                return m_ConfigurationFolder;
            }
            set
            {
                m_ConfigurationFolder = value;
            }
        }

        #endregion Properties

        #region Public methods

        /// <summary>
        /// Reads the location file when there is one and creates the folder if it is missing.
        /// Returns false when the default folder is used.
        /// </summary>
        public bool ReadConfigurationFile()
        {
            bool found = false;
            string locationFile = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "ConfigurationLocation.xml");

            if (File.Exists(locationFile))
            {
                ConfigurationLocation location = Serializer.LoadReadOnly<ConfigurationLocation>(locationFile);
                if (!string.IsNullOrEmpty(location.ConfigurationFolder))
                {
                    m_ConfigurationFolder = location.ConfigurationFolder;
                    found = true;
                }
            }

            Directory.CreateDirectory(m_ConfigurationFolder);
            return found;
        }

        #endregion Public methods
    }
}
