using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace SelveZa.Tests
{
    /// <summary>
    /// A copy of 010_SelveZa/layout in a temp folder, made ready to run: iadd.exe in
    /// IronCAD/bin/Deployer, a host file with a product version as IronCAD/bin/ironcad.exe and the
    /// add-in file of the Sample add-in. Runs iadd there as a user does, with HOME and the event log
    /// pointed into the temp folder so that its registry and log writes stay there.
    /// </summary>
    internal sealed class HostLayout : IDisposable
    {
        private static readonly XNamespace Asm = "urn:schemas-microsoft-com:asm.v1";
        private readonly string folder;

        public HostLayout()
        {
            folder = Path.Combine(Path.GetTempPath(), "iadd-" + Guid.NewGuid().ToString("N"));
            CopyFolder(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "layout"), folder);
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iadd.exe"), Path.Combine(Deployer, "iadd.exe"));
            File.Copy(typeof(HostLayout).Assembly.Location, Path.Combine(Bin, "ironcad.exe"));
            File.WriteAllText(Path.Combine(Deployer, "Sample", "Sample.AddIn.dll"), string.Empty);
        }

        public string Bin => Path.Combine(folder, "IronCAD", "bin");
        public string Deployer => Path.Combine(Bin, "Deployer");
        public string AddInConfig => Path.Combine(folder, "IronCAD", "config", "Ironcad.Addin.config");
        public string HostManifest => Path.Combine(Bin, "IronCad.exe.manifest");
        private string Home => Path.Combine(folder, "home");

        /// <summary>Adds an add-in folder like Sample's under another name.</summary>
        public void AddAddIn(string name, bool withManifest)
        {
            string addInFolder = Directory.CreateDirectory(Path.Combine(Deployer, name)).FullName;
            File.WriteAllText(Path.Combine(addInFolder, name + ".AddIn.dll"), string.Empty);
            if (withManifest)
            {
                string manifest = File.ReadAllText(Path.Combine(Deployer, "Sample", "Sample.AddIn.manifest"));
                File.WriteAllText(Path.Combine(addInFolder, name + ".AddIn.manifest"), manifest.Replace("Sample", name));
            }
        }

        /// <summary>Runs iadd.exe from its folder with the arguments and returns what it printed.</summary>
        public string Run(params string[] args)
        {
            var start = new ProcessStartInfo("mono", "iadd.exe " + string.Join(" ", args.Select(a => "\"" + a + "\"")))
            {
                WorkingDirectory = Deployer,
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
            };
            start.EnvironmentVariables["HOME"] = Home;
            start.EnvironmentVariables["MONO_EVENTLOG_TYPE"] = "local:" + Path.Combine(folder, "eventlog");
            using (Process process = Process.Start(start))
            {
                process.StandardInput.Close();
                string output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return output;
            }
        }

        /// <summary>The inprocserver of each AddIn entry of the host's add-in list.</summary>
        public string[] ConfigEntries() =>
            XDocument.Load(AddInConfig).Descendants("AddIn").Select(a => (string)a.Element("inprocserver")).ToArray();

        public XElement ConfigEntry(string dllName) =>
            XDocument.Load(AddInConfig).Descendants("AddIn").Single(a => (string)a.Element("inprocserver") == dllName);

        /// <summary>The assembly names of the dependencies in the host's application manifest.</summary>
        public string[] ManifestDependencies() =>
            XDocument.Load(HostManifest).Descendants(Asm + "dependency")
                .Select(d => (string)d.Descendants(Asm + "assemblyIdentity").Single().Attribute("name")).ToArray();

        /// <summary>
        /// The values file of HKCU\SOFTWARE\IronCAD\IRONCAD 22.0\Applications\name as Mono keeps it
        /// (22.0 is the product version of this test assembly, the host file here), or null.
        /// </summary>
        public XDocument RegistryKey(string name)
        {
            string file = Path.Combine(Home, ".mono", "registry", "CurrentUser", "software", "ironcad", "ironcad 22.0",
                                       "applications", name.ToLowerInvariant(), "values.xml");
            return File.Exists(file) ? XDocument.Load(file) : null;
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        private static void CopyFolder(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from))
            {
                File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
            }
            foreach (string sub in Directory.GetDirectories(from))
            {
                CopyFolder(sub, Path.Combine(to, Path.GetFileName(sub)));
            }
        }
    }
}
