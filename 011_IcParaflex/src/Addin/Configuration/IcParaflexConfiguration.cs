/*
 * Holds the add-in's export and display settings and saves them to IcParaflexConfiguration.xml in
 * the folder given by a ConfigurationLocation. An instance built with that location calls
 * ReadConfigurationFile. If no file exists, that method first writes a default-constructed
 * instance through Serializer. It then loads the file into a second instance, copies its values
 * into this one with SetConfiguration, and runs ValidateConfiguration. Validation asks for an
 * output folder when the stored one does not exist, and it always ends in SaveConfigurationFile,
 * so each successful read also rewrites the file. Errors are shown in a message box and reported
 * as a false return.
 */
namespace IcParaflex.Addin.Configuration
{
    #region

    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms;

    #endregion

    /// <summary>
    ///
    /// </summary>
    [Serializable]
    public class IcParaflexConfiguration
    {
        #region Private members

        /// <summary>
        ///
        /// </summary>
        private readonly string m_AssemblyName = Assembly.GetExecutingAssembly().GetName().Name;

        /// <summary>
        /// Both are set only by the ConfigurationLocation constructor. ReadConfigurationFile and
        /// SaveConfigurationFile use m_ConfigurationFile.FullName without a null check, so they
        /// need an instance built that way.
        /// </summary>
        private ConfigurationLocation m_ConfigurationLocation = null;
        private FileInfo m_ConfigurationFile = null;

        /// <summary>
        /// Stored exactly as assigned; only the IniOutputPath getter trims a trailing backslash.
        /// </summary>
        private string m_IniOutputPath = string.Empty;

        private string m_FixToolSequensCode = string.Empty;

        private bool m_CreateSubfolders = false;
        private bool m_ClearExportDirecory = false;

        private bool m_DrillPanelsOnly = false;
        private bool m_ExportChamfer = false;
        private bool m_ExportBlend = false;
        private bool m_ExportSmartPanelsOnly = true; // Export IcSmartPanels only =TRUE, Export Deprecated IcSmartParts only = FALSE

        private bool m_UseProductLabel = true;
        private bool m_CreateProductLabelSubfolders = true;

        private string m_IgnoreChamferExportCadTool = string.Empty;
        private string m_IgnoreBlendExportCadTool = string.Empty;

        private string m_ReplaceWhiteSpaceChar = string.Empty;

        private string m_ReplaceInvalidMprChar = string.Empty;
        private bool m_UseCadId = true;
        private bool m_CncSequenceNumber = true;

        /// <summary>
        /// Stays null unless assigned, because neither constructor creates the list.
        /// </summary>
        private List<int> m_CalroniaCncIds = null;

        private int m_CADToolsWidth = 200;

        private bool m_ShowParaFlexExportButtons = true;

        private bool m_ShowParaFlexExportCADTools = true;

        #endregion Private members

        #region Constructors

        /// <summary>
        ///
        /// </summary>
        public IcParaflexConfiguration()
        {
            // These defaults differ from the field initializers: DrillPanelsOnly becomes true and
            // CncSequenceNumber false, while m_ExportSmartPanelsOnly and m_CalroniaCncIds keep
            // their initial true and null. ReadConfigurationFile writes these values when no file
            // exists yet.
            m_IniOutputPath = @"C:\WoodLabCAM\ParaFlexExport\";
            m_CreateSubfolders = false;
            m_UseProductLabel = true;
            m_CreateProductLabelSubfolders = true;
            m_ClearExportDirecory = false;
            m_DrillPanelsOnly = true;
            m_ReplaceWhiteSpaceChar = string.Empty;
            m_ReplaceInvalidMprChar = string.Empty;
            m_CncSequenceNumber = false;
            m_UseCadId = true;
            m_ExportBlend = false;
            m_ExportChamfer = false;
            m_IgnoreBlendExportCadTool = string.Empty;
            m_IgnoreChamferExportCadTool = string.Empty;
            m_ShowParaFlexExportButtons = true;
            m_ShowParaFlexExportCADTools = true;
            m_CADToolsWidth = 200;
        }

        /// <summary>
        /// Only points the instance at its file. The settings keep their field initializers (empty
        /// output path, DrillPanelsOnly false, CncSequenceNumber true) until ReadConfigurationFile
        /// copies loaded values in.
        /// </summary>
        public IcParaflexConfiguration(ConfigurationLocation configurationLocation)
        {
            m_ConfigurationLocation = configurationLocation;

            // The file name is fixed, so each configuration folder holds at most one settings
            // file.
            m_ConfigurationFile = new FileInfo(System.IO.Path.Combine(configurationLocation.ConfigurationFolder, "IcParaflexConfiguration.xml"));
        }

        #endregion Constructors

        #region Properties

        public string IniOutputPath
        {
            // Returns the stored path without one trailing backslash. The default
            // C:\WoodLabCAM\ParaFlexExport\ comes back as C:\WoodLabCAM\ParaFlexExport, and a path
            // ending in two backslashes loses only the last one. Null and empty both come back as
            // empty.
            get
            {
                if (string.IsNullOrEmpty(m_IniOutputPath))
                {
                    return string.Empty;
                }
                // Length is at least 1 here, because the null or empty case already returned.
                if (m_IniOutputPath.Substring(m_IniOutputPath.Length - 1, 1) == "\\")
                {
                    return m_IniOutputPath.Substring(0, m_IniOutputPath.Length - 1);
                }
                return m_IniOutputPath;
            }
            set
            {
                m_IniOutputPath = value;
            }
        }

        public string ReplaceWhiteSpaceChar
        {
            get
            {
                return m_ReplaceWhiteSpaceChar;
            }
            set
            {
                m_ReplaceWhiteSpaceChar = value;
            }
        }
        public string ReplaceInvalidMprChar
        {
            get
            {
                return m_ReplaceInvalidMprChar;
            }
            set
            {
                m_ReplaceInvalidMprChar = value;
            }
        }

        /// <summary>
        ///
        /// </summary>
        public bool CreateSubfolders
        {
            get
            {
                return m_CreateSubfolders;
            }
            set
            {
                m_CreateSubfolders = value;
            }
        }

        public bool UseProductLabel
        {
            get
            {
                return m_UseProductLabel;
            }
            set
            {
                m_UseProductLabel = value;
            }
        }

        public bool CreateProductLabelSubfolders
        {
            get
            {
                return m_CreateProductLabelSubfolders;
            }
            set
            {
                m_CreateProductLabelSubfolders = value;
            }
        }

        public bool ClearExportDirecory
        {
            get
            {
                return m_ClearExportDirecory;
            }
            set
            {
                m_ClearExportDirecory = value;
            }
        }

        public bool DrillPanelsOnly
        {
            get
            {
                return m_DrillPanelsOnly;
            }
            set
            {
                m_DrillPanelsOnly = value;
            }
        }

        public bool ExportSmartPanelsOnly
        {
            get
            {
                return m_ExportSmartPanelsOnly;
            }
            set
            {
                m_ExportSmartPanelsOnly = value;
            }
        }

        public bool UseCadId
        {
            get
            {
                return m_UseCadId;
            }
            set
            {
                m_UseCadId = value;
            }
        }

        public bool CncSequenceNumber
        {
            get
            {
                return m_CncSequenceNumber;
            }
            set
            {
                m_CncSequenceNumber = value;
            }
        }

        public bool ExportBlend
        {
            get
            {
                return m_ExportBlend;
            }
            set
            {
                m_ExportBlend = value;
            }
        }

        public bool ExportChamfer
        {
            get
            {
                return m_ExportChamfer;
            }
            set
            {
                m_ExportChamfer = value;
            }
        }

        public string IgnoreChamferExportCadTool
        {
            get
            {
                return m_IgnoreChamferExportCadTool;
            }
            set
            {
                m_IgnoreChamferExportCadTool = value;
            }
        }

        public string IgnoreBlendExportCadTool
        {
            get
            {
                return m_IgnoreBlendExportCadTool;
            }
            set
            {
                m_IgnoreBlendExportCadTool = value;
            }
        }

        /// <summary>
        /// The setter stores the list reference itself, so later changes to the caller's list show
        /// up here.
        /// </summary>
        public List<int> CalroniaCncIds
        {
            get
            {
                return m_CalroniaCncIds;
            }
            set
            {
                m_CalroniaCncIds = value;
            }
        }

        /// <summary>
        ///
        /// </summary>
        public bool ShowParaFlexExportButtons
        {
            get
            {
                return m_ShowParaFlexExportButtons;
            }
            set
            {
                m_ShowParaFlexExportButtons = value;
            }
        }

        /// <summary>
        ///
        /// </summary>
        public bool ShowParaFlexExportCADTools
        {
            get
            {
                return m_ShowParaFlexExportCADTools;
            }
            set
            {
                m_ShowParaFlexExportCADTools = value;
            }
        }

        public int CADToolsWidth
        {
            get
            {
                return m_CADToolsWidth;
            }
            set
            {
                m_CADToolsWidth = value;
            }
        }

        #endregion Properties

        #region Public methods

        /// <summary>
        ///
        /// </summary>
        /// <param name="configuration"></param>
        private void SetConfiguration(IcParaflexConfiguration configuration)
        {
            // Copies the export and display settings from configuration into this instance, but
            // not the file location or m_FixToolSequensCode. ReadConfigurationFile passes the
            // loaded copy and SaveConfigurationFile passes this. The path is read through the
            // IniOutputPath getter, so the stored value loses a trailing backslash, while the
            // other values are copied unchanged.
            m_IniOutputPath = configuration.IniOutputPath;
            m_CreateSubfolders = configuration.m_CreateSubfolders;
            m_UseProductLabel = configuration.m_UseProductLabel;
            m_CreateProductLabelSubfolders = configuration.m_CreateProductLabelSubfolders;
            m_ClearExportDirecory = configuration.ClearExportDirecory;
            m_DrillPanelsOnly = configuration.DrillPanelsOnly;
            m_ExportSmartPanelsOnly = configuration.ExportSmartPanelsOnly;
            m_ReplaceWhiteSpaceChar = configuration.ReplaceWhiteSpaceChar;
            m_ReplaceInvalidMprChar = configuration.ReplaceInvalidMprChar;
            m_UseCadId = configuration.UseCadId;
            m_CncSequenceNumber = configuration.CncSequenceNumber;
            // Copies the reference, not the items, so both instances share one list.
            m_CalroniaCncIds = configuration.CalroniaCncIds;
            m_ExportChamfer = configuration.ExportChamfer;
            m_ExportBlend = configuration.ExportBlend;
            m_IgnoreChamferExportCadTool = configuration.m_IgnoreChamferExportCadTool;
            m_IgnoreBlendExportCadTool = configuration.m_IgnoreBlendExportCadTool;
            m_ShowParaFlexExportButtons = configuration.ShowParaFlexExportButtons;
            m_ShowParaFlexExportCADTools = configuration.ShowParaFlexExportCADTools;
            m_CADToolsWidth = configuration.CADToolsWidth;
        }

        /// <summary>
        ///
        /// </summary>
        /// <param name="configuration"></param>
        /// <returns></returns>
        private void ValidateConfiguration(IcParaflexConfiguration configuration)
        {
            // Checks the loaded copy. An empty or null path counts as a missing folder. In that
            // case the user picks a folder, and the choice is written to both that copy and this
            // instance.
            if (!System.IO.Directory.Exists(configuration.IniOutputPath))
            {
                IniOutputPath = configuration.IniOutputPath = Utilities.FolderDialogBrowser("Select CAM output folder.");

                // Saves early only when the picked folder exists. Otherwise the missing path stays
                // in memory until the save below.
                if (!string.IsNullOrEmpty(configuration.IniOutputPath) && System.IO.Directory.Exists(configuration.IniOutputPath))
                {
                    SaveConfigurationFile();
                }
            }

            // Runs whether or not a folder was picked, so each call writes this instance's current
            // settings back to the file.
            SaveConfigurationFile();
        }

        /// <summary>
        ///
        /// </summary>
        /// <returns></returns>
        public bool ReadConfigurationFile()
        {
            try
            {
                // Starts from the parameterless-constructor defaults, which are what gets written
                // when the file is missing.
                IcParaflexConfiguration configuration = new IcParaflexConfiguration();

                //Create file if doesn't exist

                if (!System.IO.File.Exists(m_ConfigurationFile.FullName))
                {
                    // Creating the file here also lets SaveConfigurationFile work later, because
                    // FileInfo.IsReadOnly throws for a file that does not exist.
                    Serializer.Save<IcParaflexConfiguration>(configuration, m_ConfigurationFile.FullName);
                }

                if (System.IO.File.Exists(m_ConfigurationFile.FullName))
                {
                    try
                    {
                        try
                        {
                            // The loaded instance replaces the defaults. SetConfiguration runs
                            // before validation, so the save inside ValidateConfiguration writes
                            // values that already match the file apart from any newly picked
                            // folder.
                            configuration = (IcParaflexConfiguration)Serializer.Load<IcParaflexConfiguration>(m_ConfigurationFile.FullName);

                            SetConfiguration(configuration);
                            ValidateConfiguration(configuration);

                            // Returns true even when the folder prompt produced no folder or a
                            // save failed, since ValidateConfiguration reports nothing back.
                            return true;
                        }
                        catch (Exception ex)
                        {
                            // Failed reading config. Probably missing, corrupt or outdated
                            configuration = null;
                            // Shows the file path and the exception text, then falls through to
                            // the final return false. The caption comes from ToString(), which
                            // this class does not override, so it is the type's full name.
                            MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the configuration file [{0}\n\n{1}]", m_ConfigurationFile.FullName, ex.Message),
                                ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    catch (NullReferenceException nullEx)
                    {
                        MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the configuration file [{0}\n\n{1}]", m_ConfigurationFile.FullName, nullEx.Message),
                            ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Cannot find the configuration file [{0}]", m_ConfigurationFile.FullName)
                        , ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception ex)
            {
                // Catches errors outside the load itself, such as a failed default save or a null
                // m_ConfigurationFile.
                MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the configuration\n\n{0}]", ex.Message),
                    ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return false;
        }

        public bool SaveConfigurationFile()
        {
            try
            {
                // A fresh FileInfo reads the file's current attributes instead of any values
                // cached in m_ConfigurationFile.
                FileInfo configurationFileInfo = new FileInfo(m_ConfigurationFile.FullName);

                // A read-only file is skipped without a message, and the method still returns
                // true.
                if (!(configurationFileInfo.IsReadOnly))
                {
                    Serializer.Save<IcParaflexConfiguration>(this, m_ConfigurationFile.FullName);
                }

                // Copying this onto itself changes only the output path: the stored value loses
                // one trailing backslash after the save.
                SetConfiguration(this);

                return true;
            }
            catch (Exception ex)
            {
                // Any failure, including a missing file making IsReadOnly throw, ends here and
                // returns false.
                MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to save the configuration file [{0}\n\n{1}]", m_ConfigurationFile.FullName, ex.Message),
                    ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return false;
        }

        #endregion Public methods
    }
}
