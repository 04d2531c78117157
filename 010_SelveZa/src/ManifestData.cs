namespace SelveZa
{
    /// <summary>
    /// ManifestData.
    /// </summary>
    internal class ManifestData
    {
        /// <summary>
        /// Assembly Name.
        /// </summary>
        private string m_Name;
        
        /// <summary>
        /// Addin version.
        /// </summary>
        private string m_Version;

        /// <summary>
        /// Key for signing.
        /// </summary>
        private string m_PublicKeyToken;

        /// <summary>
        /// Processor.
        /// </summary>
        private string m_ProcessorArchitecture;

        /// <summary>
        /// Main class GUID.
        /// </summary>
        private string m_MainClassGuid;

        /// <summary>
        /// Gets or sets the AssemblyName.
        /// </summary>
        /// <value>String representing the name of the assembly.</value>
        public string Name
        {
            // The value is stored exactly as given, with no check that it matches a file name.
            get
            {
                return this.m_Name;
            }

            set
            {
                this.m_Name = value;
            }
        }

        /// <summary>
        /// Gets or sets version.
        /// </summary>
        /// <value>String representing version.</value>
        public string Version
        {
            // The value is kept as a string, so its format is not enforced here.
            get
            {
                return this.m_Version;
            }

            set
            {
                this.m_Version = value;
            }
        }

        /// <summary>
        /// Gets or sets the Public Key.
        /// </summary>
        /// <value>String representing the public Key token.</value>
        public string PublicKeyToken
        {
            // The value is stored as given, with no check of its length or its characters.
            get
            {
                return this.m_PublicKeyToken;
            }

            set
            {
                this.m_PublicKeyToken = value;
            }
        }

        /// <summary>
        /// Gets or sets processor architecture.
        /// </summary>
        /// <value>String representing processor of the architecture.</value>
        public string ProcessorArchitecture
        {
            // The value is stored as given, and it is not validated against any list of
            // architectures.
            get
            {
                return this.m_ProcessorArchitecture;
            }

            set
            {
                this.m_ProcessorArchitecture = value;
            }
        }

        /// <summary>
        /// Gets or sets MainClassGuid.
        /// </summary>
        /// <value>The main class GUID.</value>
        public string MainClassGuid
        {
            // The value is kept as a string rather than a System.Guid, so its format is not
            // checked here.
            get
            {
                return this.m_MainClassGuid;
            }

            set
            {
                this.m_MainClassGuid = value;
            }
        }
    }
}
