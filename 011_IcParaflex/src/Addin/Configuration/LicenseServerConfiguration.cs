namespace IcParaflex.Addin.Configuration
{
    using System;
    using System.Globalization;
    using System.IO;
    using System.Net;
    using System.Reflection;
    using System.Windows.Forms;
    using System.Xml.Serialization;

    [Serializable]
    public class LicenseServerConfiguration
    {
        /// <summary>
        ///
        /// </summary>
        private readonly string m_AssemblyName = Assembly.GetExecutingAssembly().GetName().Name;

        public LicenseServerConfiguration()
        {
        }

        [XmlIgnore]
        public IPAddress IpAddress { get; set; }

        public string Port { get; set; }

        [XmlIgnore]
        public string LicenseServerAddress { get { return IpAddress.ToString(); } }

        [XmlIgnore]
        public int LicenseServerPort
        {
            // Falls back to 31337 when Port is null, empty, not a whole number, or outside int
            // range. For example, "8080" gives 8080 and "abc" gives 31337.
            get
            {
                int port;
                if (!int.TryParse(Port, out port))
                {
                    port = 31337;
                }
                return port;
            }
        }

        public string XmlIPAddress
        {
            get
            {
                return IpAddress.ToString();
            }
            set
            {
                // Null or whitespace clears the address. Any other text goes to IPAddress.Parse,
                // which throws FormatException for text that is not an address.
                if (!string.IsNullOrWhiteSpace(value))
                {
                    IpAddress = IPAddress.Parse(value);
                }
                else
                {
                    IpAddress = null;
                }
            }
        }

        public bool ReadConfigurationFile()
        {
            try
            {
                LicenseServerConfiguration configuration = new LicenseServerConfiguration();

                string appDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);

                // Builds CommonApplicationData\CalroniaAddin\LicenseConfig.config.
                string licenseConfigFile = string.Format("{0}\\CalroniaAddin\\{1}", appDataFolder, "LicenseConfig.config");

                if (!System.IO.File.Exists(licenseConfigFile))
                {
                    configuration.XmlIPAddress = "127.0.0.1";
                    configuration.Port = "31337";

                    Serializer.Save<LicenseServerConfiguration>(configuration, licenseConfigFile);

                    // The first call only writes defaults and reports false, leaving this
                    // instance's address and port unset until a later call loads the file.
                    return false;
                }

                if (System.IO.File.Exists(licenseConfigFile))
                {
                    try
                    {
                        try
                        {
                            configuration = Serializer.LoadReadOnly<LicenseServerConfiguration>(licenseConfigFile);
                            // Parses the loaded address text again. If the file's address is
                            // empty, the loaded IpAddress is null, so the XmlIPAddress getter
                            // throws and the catch below reports it and returns false.
                            this.IpAddress = IPAddress.Parse(configuration.XmlIPAddress);
                            this.Port = configuration.Port;
                        }
                        catch (Exception ex)
                        {
                            // Failed reading config. Probably missing, corrupt or outdated
                            configuration = null;
                            MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the license configuration\n\n{0}]", ex.Message),
                                ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);

                            return false;
                        }
                    }
                    catch (NullReferenceException nullEx)
                    {
                        MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the license configuration file [{0}\n\n{1}]", licenseConfigFile, nullEx.Message),
                            ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);

                        return false;
                    }
                }
                else
                {
                    MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Cannot find license configuration file [{0}]", licenseConfigFile)
                        , ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);

                    return false;
                }

                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format(CultureInfo.CurrentCulture, "Error trying to read the license configuration\n\n{0}]", ex.Message),
                    ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error);

                return false;
            }
        }
    }
}
