/*
 * Tests the add-in's configuration classes against a temporary host set up by AddinHost.
 * ConfigurationLocation is read first and then passed to IcParaflexConfiguration and
 * CadToolConfiguration, so those two are built only after it. One test starts with no files and
 * checks the defaults that reading writes back. The other saves changed settings and reads them
 * into a fresh instance.
 */
using System.IO;
using System.Linq;
using System.Xml.Linq;
using IcParaflex.Addin.Configuration;
using Xunit;

namespace IcParaflex.Tests
{
    public class ConfigurationTests
    {
        /// <summary>
        /// Without files the settings and the CAD-tool list are written with their defaults; the
        /// default CAM folder does not exist here, so the folder prompt comes up and its cancel
        /// leaves the path empty.
        /// </summary>
        [Fact]
        public void MissingFilesAreWrittenWithTheDefaults()
        {
            using (var host = new AddinHost())
            {
                // Both XML files and then their folder are removed, so reading must recreate all
                // of them; Directory.Delete without recursion needs an empty folder, which is why
                // the file deletes come first.
                File.Delete(Path.Combine(host.ConfigurationFolder, "IcParaflexConfiguration.xml"));
                File.Delete(Path.Combine(host.ConfigurationFolder, "CadToolConfiguration.xml"));
                Directory.Delete(host.ConfigurationFolder);
                var location = new ConfigurationLocation();
                Assert.True(location.ReadConfigurationFile());
                var configuration = new IcParaflexConfiguration(location);
                var tools = new CadToolConfiguration(location);

                Assert.True(configuration.ReadConfigurationFile());
                Assert.True(tools.ReadConfigurationFile());

                // Single fails if the location read or the tool-list read also raised a dialog, so
                // only the folder prompt may appear.
                Assert.Single(host.Dialogs);
                XElement saved = XDocument.Load(Path.Combine(host.ConfigurationFolder, "IcParaflexConfiguration.xml")).Root;
                Assert.Equal("true", (string)saved.Element("DrillPanelsOnly"));
                Assert.Equal("false", (string)saved.Element("CncSequenceNumber"));
                Assert.Equal("true", (string)saved.Element("ShowParaFlexExportCADTools"));
                Assert.Equal("200", (string)saved.Element("CADToolsWidth"));
                Assert.Equal(string.Empty, configuration.IniOutputPath);
                Assert.Equal("NONE", tools.CadToolItems.Single().Code);
            }
        }

        /// <summary>What is saved reads back, the output folder without its trailing separator.</summary>
        [Fact]
        public void SettingsRoundTrip()
        {
            using (var host = new AddinHost())
            {
                var location = new ConfigurationLocation();
                location.ReadConfigurationFile();
                var configuration = new IcParaflexConfiguration(location);
                configuration.ReadConfigurationFile();
                // The trailing backslash is added on purpose, because the read-back at the end
                // expects host.OutputFolder without it.
                configuration.IniOutputPath = host.OutputFolder + "\\";
                configuration.UseCadId = false;
                configuration.IgnoreChamferExportCadTool = "T8";
                Assert.True(configuration.SaveConfigurationFile());

                // A second instance over the same location reads from disk, so the asserts check
                // the saved file rather than the object that saved it.
                var read = new IcParaflexConfiguration(location);
                Assert.True(read.ReadConfigurationFile());

                Assert.Equal(host.OutputFolder, read.IniOutputPath);
                Assert.False(read.UseCadId);
                Assert.Equal("T8", read.IgnoreChamferExportCadTool);
                // Empty confirms that neither the reads nor the save raised any prompt in this
                // run.
                Assert.Empty(host.Dialogs);
            }
        }
    }
}
