namespace SelveZa
{
    using System.IO;

    /// <summary>
    /// Data to read and write.
    /// </summary>
    internal class InstallationData
    {
        #region private data

        /// <summary>
        /// The add-in name.
        /// </summary>
        private string m_AddInName;

        /// <summary>
        /// The setting-FileName.
        /// </summary>
        private string m_SettingsFileName;

        /// <summary>
        /// The IronCAD-root.
        /// </summary>
        private string m_IronCadRoot;

        /// <summary>
        /// The DLL-location.
        /// </summary>
        private string m_DllLocation;

        /// <summary>
        /// The DLL-Name.
        /// </summary>
        private string m_DllName;

        /// <summary>
        /// The  addin display-name, used in the ironcad addin config.
        /// </summary>
        private string m_Displayname;

        /// <summary>
        /// The  addin description, used in the ironcad addin config.
        /// </summary>
        private string m_Description;

        /// <summary>
        /// The visual studio reg key version.
        /// </summary>
        private string m_RegKeyVersion;

        /// <summary>
        /// The Dot-net sign tool version.
        /// </summary>
        private string m_SignVersion;

        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="InstallationData" /> class.
        /// </summary>
        public InstallationData()
        {
        }

        /// <summary>
        /// Gets or sets the addin name.
        /// </summary>
        /// <value>The name of the addin.</value>
        public string AddinName
        {
            // The value is stored and returned as given, with no trimming or validation, and it
            // may be null.
            get
            {
                return m_AddInName;
            }

            set
            {
                m_AddInName = value;
            }
        }

        /// <summary>
        /// Gets or sets the name of the settings file.
        /// </summary>
        /// <value>The name of the settings file.</value>
        public string SettingsFileName
        {
            get
            {
                return m_SettingsFileName;
            }

            set
            {
                m_SettingsFileName = value;
            }
        }

        /// <summary>
        /// Gets or sets the IronCAD root.
        /// </summary>
        /// <value>The IronCAD root.</value>
        public string IronCadRoot
        {
            // This is the folder that holds the application's executable. IronCADManifest,
            // IronCADconfig and IronCADAddInConfig are all derived from it each time they are
            // read.
            get
            {
                return m_IronCadRoot;
            }

            set
            {
                m_IronCadRoot = value;
            }
        }

        /// <summary>
        /// Gets or sets the DLL location.
        /// </summary>
        /// <value>The DLL location.</value>
        public string DllLocation
        {
            get
            {
                return m_DllLocation;
            }

            set
            {
                m_DllLocation = value;
            }
        }

        /// <summary>
        /// Gets or sets the name of the DLL.
        /// </summary>
        /// <value>The name of the DLL.</value>
        public string DllName
        {
            // The value is expected to include its extension, because DllManifest and
            // AssemblyIdentityName cut off only the part that Path.GetExtension returns. A name
            // with no extension is used whole.
            get
            {
                return m_DllName;
            }

            set
            {
                m_DllName = value;
            }
        }

        /// <summary>
        /// Gets the name of the DLL manifest.
        /// </summary>
        /// <value>The name of the DLL manifest.</value>
        public string DllManifest
        {
            get
            {
                // Both DllLocation and DllName must be set, otherwise the result is empty. Only
                // the extension is replaced, so "MyAddin.dll" gives "MyAddin.manifest", and
                // "My.Addin.dll" gives "My.Addin.manifest".
                if (!(string.IsNullOrEmpty(this.DllLocation) || string.IsNullOrEmpty(this.DllName)))
                {
                    // Only the file name is returned, never a full path, so DllLocation is checked
                    // here but is not part of the result.
                    return string.Format(
                        System.Globalization.CultureInfo.CurrentCulture,
                        "{0}.manifest",
                        this.DllName.Substring(0, this.DllName.Length - Path.GetExtension(this.DllName).Length));
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the name of the manifest assembly identity.
        /// </summary>
        /// <value>The name of the manifest assembly identity.</value>
        public string AssemblyIdentityName
        {
            get
            {
                // This is the same stem as DllManifest without ".manifest", so "MyAddin.dll" gives
                // "MyAddin". Unlike DllManifest it does not require DllLocation.
                if (!string.IsNullOrEmpty(this.DllName))
                {
                    return string.Format(
                        System.Globalization.CultureInfo.CurrentCulture,
                        "{0}", 
                        this.DllName.Substring(0, this.DllName.Length - Path.GetExtension(this.DllName).Length));
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the ironcad manifest.
        /// </summary>
        /// <value>The ironcad manifest.</value>
        public string IronCADManifest
        {
            get
            {
                // Path.Combine adds the separator only when needed, so the root may be given with
                // or without a trailing backslash. A null root makes this throw.
                return Path.Combine(this.IronCadRoot, "IronCad.exe.manifest");
            }
        }

        /// <summary>
        /// Gets the ironcad config.
        /// </summary>
        /// <value>The ironcad config.</value>
        public string IronCADconfig
        {
            get
            {
                // This sits next to the manifest in the same root folder, and the same null-root
                // rule applies as for IronCADManifest.
                return Path.Combine(this.IronCadRoot, "IronCad.exe.config");
            }
        }

        /// <summary>
        /// Gets the ironcad add in config.
        /// </summary>
        /// <value>The ironcad add in config.</value>
        public string IronCADAddInConfig
        {
            get
            {
                string result = this.IronCadRoot;

                // harmonize the path,  normal user enter by IronCAD-root their root up to the IronCAD root directory (c:\dvlp\IronCAD) but computer would expect something like c:\Dvlp\IronCAD\ 
                while (result.Substring(result.Length - 1, 1) == "\\" || result.Substring(result.Length - 1, 1) == "/")
                {
                    result = result.Substring(0, result.Length - 1);
                }

                // The config folder is a sibling of the root, not a child of it. For example
                // "c:\dvlp\IronCAD" gives "c:\dvlp\config\Ironcad.Addin.config".
                result = Path.Combine(result.Substring(0, result.Length - Path.GetFileName(result).Length), "config", "Ironcad.Addin.config");
                return result;
            }
        }

        /// <summary>
        /// Gets or sets the displayname.
        /// </summary>
        /// <value>The displayname.</value>
        public string Displayname
        {
            get
            {
                return m_Displayname;
            }

            set
            {
                m_Displayname = value;
            }
        }

        /// <summary>
        /// Gets or sets the description.
        /// </summary>
        /// <value>The description.</value>
        public string Description
        {
            get
            {
                return m_Description;
            }

            set
            {
                m_Description = value;
            }
        }

        /// <summary>
        /// Gets or sets the reg key version.
        /// </summary>
        /// <value>The reg key version.</value>
        public string RegKeyVersion
        {
            // The value is kept as text and is never parsed or checked in this class.
            get
            {
                return m_RegKeyVersion;
            }

            set
            {
                m_RegKeyVersion = value;
            }
        }

        /// <summary>
        /// Gets or sets the sign version.
        /// </summary>
        /// <value>The sign version.</value>
        public string SignVersion
        {
            get
            {
                return m_SignVersion;
            }

            set
            {
                m_SignVersion = value;
            }
        }
    }
}
