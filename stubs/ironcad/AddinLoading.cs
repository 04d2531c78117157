// Host stand-in (ironcad.exe), add-in loading: what the host does at start with the add-ins the
// deployer (iadd) registered. It reads config/Ironcad.Addin.config (beside the bin folder), keeps
// the entries whose assembly the host's application manifest (IronCad.exe.manifest) lists as a
// dependency, finds each assembly beside the host or in a deployment folder under it, takes the
// class from the add-in's own manifest (<name>.manifest, clrClass with the entry's siteclsid),
// creates it and calls IZAddinServer.InitSelf with a site of its own. A ribbon command of a loaded
// add-in is then clicked (OnUpdate first; a disabled command does nothing) or one of its combo
// box items picked, as a user does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using interop.ValvaVik;

namespace HostAddins
{
    /// <summary>An add-in the host loaded: its entry, its object and the site it was handed.</summary>
    public class LoadedAddin
    {
        public string Name { get; internal set; }
        public string AssemblyPath { get; internal set; }
        public IZAddinServer Server { get; internal set; }
        public ZAddinSite Site { get; internal set; }
    }

    public static class AddinLoading
    {
        private static readonly XNamespace Asm = "urn:schemas-microsoft-com:asm.v1";

        /// <summary>The add-ins loaded by LoadAddins, in the order of the add-in list.</summary>
        public static List<LoadedAddin> Loaded { get; } = new List<LoadedAddin>();

        /// <summary>
        /// Loads every add-in registered for the host whose program file sits in binFolder, calls
        /// its InitSelf, and reports each step on log. An entry that cannot be loaded is reported
        /// and skipped; an exception of InitSelf is reported and the add-in stays loaded.
        /// </summary>
        public static List<LoadedAddin> LoadAddins(IZBaseApp app, string binFolder, TextWriter log)
        {
            binFolder = Path.GetFullPath(binFolder);
            string config = Path.Combine(Path.GetDirectoryName(binFolder.TrimEnd(Path.DirectorySeparatorChar)), "config", "Ironcad.Addin.config");
            if (!File.Exists(config))
            {
                log.WriteLine("No add-in list [{0}]", config);
                return Loaded;
            }

            string hostManifest = Path.Combine(binFolder, "IronCad.exe.manifest");
            var dependencies = File.Exists(hostManifest)
                ? XDocument.Load(hostManifest).Descendants(Asm + "dependency")
                    .Select(d => (string)d.Descendants(Asm + "assemblyIdentity").First().Attribute("name"))
                    .ToList()
                : new List<string>();

            foreach (XElement entry in XDocument.Load(config).Descendants("AddIn"))
            {
                string dllName = ((string)entry.Element("inprocserver") ?? string.Empty).Trim();
                string clsid = ((string)entry.Element("siteclsid") ?? string.Empty).Trim();
                string name = (string)entry.Element("displayname")?.Element("default") ?? dllName;
                string identity = Path.GetFileNameWithoutExtension(dllName);

                if (!dependencies.Any(d => string.Equals(d, identity, StringComparison.OrdinalIgnoreCase)))
                {
                    log.WriteLine("Add-in [{0}]: {1} is not in the host manifest, not loaded", name, identity);
                    continue;
                }

                string path = FindAssembly(binFolder, dllName);
                if (path == null)
                {
                    log.WriteLine("Add-in [{0}]: {1} not found, not loaded", name, dllName);
                    continue;
                }

                try
                {
                    Type type = FindClass(path, clsid);
                    var addin = new LoadedAddin
                    {
                        Name = name,
                        AssemblyPath = path,
                        Server = (IZAddinServer)Activator.CreateInstance(type),
                        Site = new ZAddinSite(app),
                    };
                    Loaded.Add(addin);
                    log.WriteLine("Add-in [{0}]: loaded {1} from {2}", name, type.FullName, path);
                    try
                    {
                        addin.Server.InitSelf(addin.Site);
                    }
                    catch (Exception ex)
                    {
                        log.WriteLine("Add-in [{0}]: InitSelf failed: {1}", name, ex.Message);
                    }
                }
                catch (Exception ex)
                {
                    log.WriteLine("Add-in [{0}]: cannot load {1}: {2}", name, path, ex.Message);
                }
            }

            return Loaded;
        }

        /// <summary>Calls DeInitSelf of every loaded add-in, as the host does when it closes.</summary>
        public static void UnloadAddins()
        {
            foreach (LoadedAddin addin in Loaded)
            {
                addin.Server.DeInitSelf();
            }

            Loaded.Clear();
        }

        /// <summary>The command of a loaded add-in with this id or name, or null.</summary>
        public static ZCommandHandler FindCommand(string idOrName) =>
            Loaded.Select(a => a.Site.FindCommand(idOrName)).FirstOrDefault(h => h != null);

        /// <summary>A user's click on a ribbon command: OnUpdate, then OnClick when enabled.</summary>
        public static bool Click(string idOrName, TextWriter log)
        {
            ZCommandHandler handler = FindCommand(idOrName);
            if (handler == null)
            {
                log.WriteLine("No ribbon command [{0}]", idOrName);
                return false;
            }

            bool ran = handler.Click();
            log.WriteLine(ran ? "Clicked [{0}]" : "[{0}] is disabled", handler.ControlDescriptor.Name);
            return ran;
        }

        /// <summary>A user's pick of item pos in a ribbon combo box: OnUpdate, then the selection
        /// when enabled.</summary>
        public static bool PickComboItem(string idOrName, int pos, TextWriter log)
        {
            ZCommandHandler handler = FindCommand(idOrName);
            if (handler == null || handler.ComboBox == null)
            {
                log.WriteLine("No ribbon combo box [{0}]", idOrName);
                return false;
            }

            bool ran = handler.SelectComboItem(pos);
            log.WriteLine(ran ? "Picked [{0}] in [{1}]" : "[{1}] is disabled; its items: {2}", ran ? handler.ComboBox.GetItem(pos) : null,
                handler.ControlDescriptor.Name, string.Join(" | ", handler.ComboBox.Items));
            return ran;
        }

        private static string FindAssembly(string binFolder, string dllName)
        {
            string path = Path.Combine(binFolder, dllName);
            if (File.Exists(path))
            {
                return path;
            }

            return Directory.EnumerateFiles(binFolder, dllName, SearchOption.AllDirectories).FirstOrDefault();
        }

        /// <summary>The class of the add-in's manifest (clrClass) with the registered class id.</summary>
        private static Type FindClass(string path, string clsid)
        {
            string manifest = Path.ChangeExtension(path, ".manifest");
            XElement clrClass = XDocument.Load(manifest).Descendants(Asm + "clrClass")
                .FirstOrDefault(c => Guid.Parse((string)c.Attribute("clsid")) == Guid.Parse(clsid));
            if (clrClass == null)
            {
                throw new InvalidOperationException("no class " + clsid + " in " + manifest);
            }

            Assembly assembly = Assembly.LoadFrom(path);
            Type type = assembly.GetType((string)clrClass.Attribute("name"), true);
            if (type.GetCustomAttribute<GuidAttribute>() is GuidAttribute guid && Guid.Parse(guid.Value) != Guid.Parse(clsid))
            {
                throw new InvalidOperationException(type.FullName + " is not class " + clsid);
            }

            return type;
        }
    }
}
