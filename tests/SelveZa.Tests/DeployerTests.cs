/*
 * Runs the iadd deployer from its folder in a sample host layout built by HostLayout, then reads
 * back the three places that deployment writes: the add-in config entries, the dependencies in the
 * host manifest, and a per-add-in registry key read as XML. Each layout already holds a
 * HostTools.dll config entry and the common-controls dependency, so both must survive every
 * change. The first tests cover one switch each. The rest check repeated installs, argument
 * errors, a missing manifest, folder-named DLLs, unknown names and a missing host executable.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using Xunit;

namespace SelveZa.Tests
{
    /// <summary>
    /// iadd run from its folder in a sample host layout, one test per switch, then the rules and
    /// error paths the deployment rests on.
    /// </summary>
    public class DeployerTests
    {
        /// <summary>
        /// This is the CLSID carried by the Sample add-in's manifest; the deployer copies it into
        /// both the config entry and the registry key's default value.
        /// </summary>
        private const string SampleClsid = "{5A3C1E2B-7D64-4F0A-9B21-3E8D6C4A1F07}";

        /// <summary>
        /// Finds the named value element of a key; Single throws when the name is absent or
        /// repeated, and the empty name selects the key's default value.
        /// </summary>
        private static string Value(XDocument key, string name) =>
            key.Root.Elements("value").Single(v => (string)v.Attribute("name") == name).Value;

        [Fact]
        public void NoArgument_DeploysEveryAddIn()
        {
            using (var layout = new HostLayout())
            {
                // Passing true gives the second add-in a manifest, so with no switch both add-ins
                // are found and deployed.
                layout.AddAddIn("Second", true);

                string output = layout.Run();

                Assert.Contains("[Sample] Addin succesfull deployed", output);
                Assert.Contains("[Second] Addin succesfull deployed", output);
                // The lists are sorted before comparing because the order in which folders are
                // deployed is not asserted.
                Assert.Equal(new[] { "HostTools.dll", "Sample.AddIn.dll", "Second.AddIn.dll" }, layout.ConfigEntries().OrderBy(s => s));
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls", "Sample.AddIn", "Second.AddIn" }, layout.ManifestDependencies().OrderBy(s => s));
                Assert.NotNull(layout.RegistryKey("Sample"));
                Assert.NotNull(layout.RegistryKey("Second"));
            }
        }

        [Fact]
        public void Install_WritesConfigEntryManifestDependencyAndRegistryKeyOfTheNamedAddInOnly()
        {
            using (var layout = new HostLayout())
            {
                layout.AddAddIn("Second", true);

                string output = layout.Run("-i", "sample");

                Assert.Contains("[Sample] Addin succesfull deployed", output);
                XElement entry = layout.ConfigEntry("Sample.AddIn.dll");
                Assert.Equal(SampleClsid, (string)entry.Element("siteclsid"));
                Assert.Equal("Sample", (string)entry.Element("displayname").Element("default"));
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls", "Sample.AddIn" }, layout.ManifestDependencies());
                XDocument key = layout.RegistryKey("Sample");
                Assert.Equal(SampleClsid, Value(key, ""));
                // The printed echo is checked as well, so the printed value and the stored one
                // must agree.
                Assert.Equal("0", Value(key, "LoadOnStartup"));
                Assert.Contains("LoadOnStartup\t: 0", output);
                Assert.Equal("1", Value(key, "ShowInList"));
                Assert.DoesNotContain("Second.AddIn.dll", layout.ConfigEntries());
                Assert.Null(layout.RegistryKey("Second"));
            }
        }

        [Fact]
        public void Install_Again_UpdatesTheEntriesInsteadOfAddingMore()
        {
            using (var layout = new HostLayout())
            {
                layout.Run("-i", "Sample");
                Assert.Contains("Sample.AddIn.dll", layout.ConfigEntries());
                string manifest = Path.Combine(layout.Deployer, "Sample", "Sample.AddIn.manifest");
                // Raising the version in the add-in's own manifest shows whether a second install
                // rewrites the host manifest from it rather than keeping the old dependency.
                File.WriteAllText(manifest, File.ReadAllText(manifest).Replace("version=\"1.0.0.0\"", "version=\"1.1.0.0\""));

                string output = layout.Run("-i", "Sample");

                Assert.Contains("Found existing AddIn matching ours.", output);
                // These are exact sequences, not sets: the existing Sample entry stays ahead of
                // HostTools.dll, and no duplicate entry or dependency is added.
                Assert.Equal(new[] { "Sample.AddIn.dll", "HostTools.dll" }, layout.ConfigEntries());
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls", "Sample.AddIn" }, layout.ManifestDependencies());
                Assert.Contains("version=\"1.1.0.0\"", File.ReadAllText(layout.HostManifest));
            }
        }

        [Fact]
        public void Remove_TakesTheAddInOutOfConfigManifestAndRegistry()
        {
            using (var layout = new HostLayout())
            {
                layout.Run("-i", "Sample");
                Assert.Contains("Sample.AddIn.dll", layout.ConfigEntries());

                string output = layout.Run("-u", "Sample");

                Assert.Contains("[Sample] Addin succesfull removed", output);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls" }, layout.ManifestDependencies());
                // Unlike -f, -u also deletes the registry key.
                Assert.Null(layout.RegistryKey("Sample"));
            }
        }

        [Fact]
        public void ForceRemove_WorksWithoutTheAddInFolderAndLeavesTheRegistry()
        {
            using (var layout = new HostLayout())
            {
                layout.Run("-i", "Sample");
                Assert.Contains("Sample.AddIn.dll", layout.ConfigEntries());
                // With the add-in folder gone, -f must remove the add-in by name alone; the
                // registry key stays, which the last assert checks.
                Directory.Delete(Path.Combine(layout.Deployer, "Sample"), true);

                string output = layout.Run("-f", "Sample");

                Assert.Contains("[Sample] Addin succesfull removed", output);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls" }, layout.ManifestDependencies());
                Assert.NotNull(layout.RegistryKey("Sample"));
            }
        }

        [Fact]
        public void Gui_PanelListsTheAddInsAndForceRemovesTheChosenOne()
        {
            using (var layout = new HostLayout())
            {
                layout.AddAddIn("Second", true);
                layout.Run("-i", "Sample");
                Assert.Contains("Sample.AddIn.dll", layout.ConfigEntries());
                // Started from its place in the layout, as a user starts it with -g (the panel's
                // force remove touches no registry, so it can run in this process).
                Assembly iadd = Assembly.LoadFrom(Path.Combine(layout.Deployer, "iadd.exe"));
                // Windows Forms expects an STA thread. The entry point does not return until the
                // panel closes, which the Join below waits for.
                var gui = new Thread(() => iadd.EntryPoint.Invoke(null, new object[] { new[] { "-g" } }));
                gui.SetApartmentState(ApartmentState.STA);
                gui.Start();
                Form panel = null;
                // Polls up to 300 times at 100 ms, about 30 seconds, for a form named ControlPanel
                // whose handle exists, because Invoke needs a created handle.
                for (int i = 0; i < 300 && panel == null; i++)
                {
                    Thread.Sleep(100);
                    panel = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Name == "ControlPanel" && f.IsHandleCreated);
                }
                Assert.NotNull(panel);

                string[] items = null;
                string shown = null;
                // All control access goes through Invoke onto the GUI thread, and the results are
                // copied into locals that are read after the thread ends.
                panel.Invoke((Action)(() =>
                {
                    var list = (ListBox)panel.Controls["addInList"];
                    items = list.Items.Cast<string>().OrderBy(s => s).ToArray();
                    // Selecting by the shown text relies on the list holding plain strings, as the
                    // cast above does too.
                    list.SelectedItem = "Sample";
                    ((Button)panel.Controls["forceRemoveButton"]).PerformClick();
                    shown = panel.Controls["outputText"].Text;
                    // Closing the panel lets the entry point return, and the Join below waits up
                    // to 30 seconds for that.
                    panel.Close();
                }));

                Assert.True(gui.Join(30000));
                Assert.Equal(new[] { "Sample", "Second" }, items);
                Assert.Contains("[Sample] Addin succesfull removed", shown);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls" }, layout.ManifestDependencies());
            }
        }

        [Fact]
        public void Help_PrintsTheUsageAndChangesNothing()
        {
            using (var layout = new HostLayout())
            {
                // The config text is saved before the run so the test can show that the help
                // switch leaves it unchanged.
                string config = File.ReadAllText(layout.AddInConfig);

                string output = layout.Run("-?");

                Assert.Contains("iadd [-i addin] [-u addin] [-f addin] [-g] [-?]", output);
                Assert.DoesNotContain("invalid argument", output);
                Assert.Equal(config, File.ReadAllText(layout.AddInConfig));
                Assert.Null(layout.RegistryKey("Sample"));
            }
        }

        [Theory]
        [InlineData("invalid argument(s): -x", "-x")]
        [InlineData("invalid argument(s): i", "i", "Sample")]
        [InlineData("invalid argument(s): -i addin missing", "-i")]
        public void BadArgument_PrintsWhatIsWrongAndTheUsageAndDeploysNothing(string message, params string[] args)
        {
            using (var layout = new HostLayout())
            {
                string output = layout.Run(args);

                Assert.Contains(message, output);
                Assert.Contains("iadd [-i addin] [-u addin] [-f addin] [-g] [-?]", output);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Null(layout.RegistryKey("Sample"));
            }
        }

        [Fact]
        public void MissingAddInManifest_IsReportedAndNothingIsWritten()
        {
            using (var layout = new HostLayout())
            {
                // Passing false leaves Second without its manifest file, so the install must stop
                // with an error and write nothing.
                layout.AddAddIn("Second", false);

                string output = layout.Run("-i", "Second");

                Assert.Contains("- Error, manifest file not found [Second.AddIn.manifest]", output);
                Assert.DoesNotContain("[Second] Addin succesfull deployed", output);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls" }, layout.ManifestDependencies());
                Assert.Null(layout.RegistryKey("Second"));
            }
        }

        [Fact]
        public void PlainFolderNamedDll_IsTheConfigEntryAndItsManifestIsRead()
        {
            using (var layout = new HostLayout())
            {
                // A folder that holds Plain.dll and Plain.manifest, with no .AddIn in the names,
                // is still found by its folder name. Its manifest is the Sample one renamed, so
                // the CLSID stays the Sample one.
                string folder = Directory.CreateDirectory(Path.Combine(layout.Deployer, "Plain")).FullName;
                File.WriteAllText(Path.Combine(folder, "Plain.dll"), string.Empty);
                File.WriteAllText(Path.Combine(folder, "Plain.manifest"),
                                  File.ReadAllText(Path.Combine(layout.Deployer, "Sample", "Sample.AddIn.manifest")).Replace("Sample", "Plain"));

                string output = layout.Run("-i", "Plain");

                Assert.Contains("[Plain] Addin succesfull deployed", output);
                Assert.Equal(SampleClsid, (string)layout.ConfigEntry("Plain.dll").Element("siteclsid"));
                Assert.DoesNotContain("Plain.AddIn.dll", layout.ConfigEntries());
            }
        }

        [Fact]
        public void UnknownAddInName_DeploysNothing()
        {
            using (var layout = new HostLayout())
            {
                // No folder is called Nope, so only the entries that were already there remain.
                string output = layout.Run("-i", "Nope");

                Assert.DoesNotContain("succesfull deployed", output);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Equal(new[] { "Microsoft.Windows.Common-Controls" }, layout.ManifestDependencies());
                Assert.Null(layout.RegistryKey("Sample"));
            }
        }

        [Fact]
        public void NoHostFolder_StopsBeforeWritingAnything()
        {
            using (var layout = new HostLayout())
            {
                // Without the host executable in bin, the deployer cannot find the application
                // folder and must stop before any write.
                File.Delete(Path.Combine(layout.Bin, "ironcad.exe"));

                string output = layout.Run("-i", "Sample");

                Assert.Contains("IronCAD application directory not found", output);
                Assert.Equal(new[] { "HostTools.dll" }, layout.ConfigEntries());
                Assert.Null(layout.RegistryKey("Sample"));
            }
        }
    }
}
