namespace IcParaflex.Addin.Configuration
{
    #region

    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Windows.Forms;

    #endregion

    /// <summary>
    /// One CAD tool of the ribbon combo: the code written into a feature's name after "|" and its
    /// description.
    /// </summary>
    [Serializable]
    public class CadToolItem
    {
        public CadToolItem()
        {
        }

        public CadToolItem(string code, string discription)
        {
            Code = code;
            Discription = discription;
        }

        public string Code { get; set; }

        public string Discription { get; set; }
    }

    /// <summary>
    /// The CAD tools offered in the ribbon combo, kept in CadToolConfiguration.xml beside
    /// IcParaflexConfiguration.xml. Item 0 stands for no tool: picking it removes a feature's tool.
    /// </summary>
    [Serializable]
    public class CadToolConfiguration
    {
        #region Private members

        private FileInfo m_ConfigurationFile = null;

        private List<CadToolItem> m_CadToolItems = new List<CadToolItem>();

        #endregion Private members

        #region Constructors

        public CadToolConfiguration()
        {
        }

        public CadToolConfiguration(ConfigurationLocation configurationLocation)
        {
            m_ConfigurationFile = new FileInfo(System.IO.Path.Combine(configurationLocation.ConfigurationFolder, "CadToolConfiguration.xml"));
        }

        #endregion Constructors

        #region Properties

        public List<CadToolItem> CadToolItems
        {
            get
            {
                return m_CadToolItems;
            }
            set
            {
                m_CadToolItems = value;
            }
        }

        #endregion Properties

        #region Public methods

        /// <summary>
        /// Writes a file with the "no tool" item when none exists, then reads it.
        /// </summary>
        public bool ReadConfigurationFile()
        {
            try
            {
                if (!System.IO.File.Exists(m_ConfigurationFile.FullName))
                {
                    CadToolConfiguration configuration = new CadToolConfiguration();
                    configuration.CadToolItems.Add(new CadToolItem("NONE", "No CAD tool"));
                    Serializer.Save<CadToolConfiguration>(configuration, m_ConfigurationFile.FullName);
                }

                m_CadToolItems = Serializer.LoadReadOnly<CadToolConfiguration>(m_ConfigurationFile.FullName).CadToolItems;
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the configuration file [{0}\n\n{1}]", m_ConfigurationFile.FullName, ex.Message),
                    ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return false;
        }

        #endregion Public methods
    }
}
