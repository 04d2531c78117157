/*
 * Runs the whole load path for a registered add-in. The test copies the built add-in and its
 * manifest into a deployer subfolder of a temporary host bin folder. It also writes a host
 * manifest that depends on the add-in's assembly identity and an add-in config entry, then hands
 * the bin folder to AddinLoading.LoadAddins. The loaded add-in's commands are then clicked and its
 * combo is driven. UnloadAddins runs in finally, so the add-ins are released even when an assert
 * fails.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using HostAddins;
using IcParaflex.Addin;
using Xunit;

namespace IcParaflex.Tests
{
    public class LoadingTests
    {
        /// <summary>
        /// The host loads the add-in the deployer registered (add-in list, host manifest, the
        /// add-in's manifest), InitSelf puts eight commands and the CAD-tool combo on the ribbon,
        /// the version check refuses today and every control stays disabled.
        /// </summary>
        [Fact]
        public void HostLoadsTheAddinAndTheExpiredVersionCheckDisablesTheRibbon()
        {
            using (var host = new AddinHost())
            {
                // The layout keeps the host manifest in bin, the add-in in Deployer\IcParaflex
                // under bin, and the config folder beside bin.
                string bin = Path.Combine(host.Folder, "IronCAD", "bin");
                string addinFolder = Directory.CreateDirectory(Path.Combine(bin, "Deployer", "IcParaflex")).FullName;
                string built = typeof(AddInManager).Assembly.Location;
                File.Copy(built, Path.Combine(addinFolder, "IcParaflex.AddIn.dll"));
                File.Copy(Path.ChangeExtension(built, ".manifest"), Path.Combine(addinFolder, "IcParaflex.AddIn.manifest"));
                // The host manifest lists the add-in as a dependentAssembly in the side-by-side
                // assembly namespace, under the same IcParaflex.AddIn name that the copied files
                // carry.
                XNamespace asm = "urn:schemas-microsoft-com:asm.v1";
                new XDocument(new XElement(asm + "assembly",
                    new XElement(asm + "dependency", new XElement(asm + "dependentAssembly",
                        new XElement(asm + "assemblyIdentity", new XAttribute("name", "IcParaflex.AddIn")))))).Save(Path.Combine(bin, "IronCad.exe.manifest"));
                Directory.CreateDirectory(Path.Combine(host.Folder, "IronCAD", "config"));
                new XDocument(new XElement("AddIns", new XElement("AddIn",
                    new XElement("inprocserver", "IcParaflex.AddIn.dll"),
                    new XElement("siteclsid", "{7EF3E52C-A529-4C61-82CE-B997471770DD}"),
                    new XElement("displayname", new XElement("default", "IcParaflex"))))).Save(Path.Combine(host.Folder, "IronCAD", "config", "Ironcad.Addin.config"));

                try
                {
                    var addins = AddinLoading.LoadAddins(host.App, bin, TextWriter.Null);

                    LoadedAddin addin = Assert.Single(addins);
                    Assert.IsType<AddInManager>(addin.Server);
                    // The version check runs during the load itself, so its stop dialog with code
                    // 3 must already be there.
                    Assert.Contains(host.Dialogs, d => d.Contains("(code 3)"));
                    string[] names = addin.Site.CommandHandlers.Select(h => h.ControlDescriptor.Name).ToArray();
                    Assert.Equal(new[] { "Panel Manager", "Convert to Panel", "Library", "Apply Drill", "Remove Drill", "Update Patterns", "CAM Export", "HW Drill", "CAD Tool" }, names);
                    // Only the first eight names are buttons, and each click returns false because
                    // the ribbon stays disabled; the ninth name is the combo, which is tried
                    // separately below.
                    foreach (string name in names.Take(8))
                    {
                        Assert.False(AddinLoading.Click(name, TextWriter.Null));
                    }

                    Assert.False(AddinLoading.PickComboItem("CAD Tool", 1, TextWriter.Null));
                    // The items are still listed even though picking one failed, each formatted as
                    // a two-digit index, a code and a description.
                    Assert.Equal(new[] { "[00] NONE - No CAD tool", "[01] T8 - Drill 8 mm", "[02] F12 - Router 12 mm" },
                        AddinLoading.FindCommand("CAD Tool").ComboBox.Items);
                }
                finally
                {
                    AddinLoading.UnloadAddins();
                }
            }
        }
    }
}
