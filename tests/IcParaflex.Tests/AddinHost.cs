using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using HostScene;
using IronCADHost;
using IcParaflex.Addin;
using IcParaflex.Addin.Configuration;
using interop.ValvaVik;
using Microsoft.Win32;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace IcParaflex.Tests
{
    /// <summary>
    /// What the tests share: the add-in's configuration folder (pointed at a temp folder by
    /// ConfigurationLocation.xml beside the add-in assembly, with a CAM output folder that exists),
    /// the host started on a scene, and the message boxes the add-in shows, closed as they open and
    /// kept for the test to read.
    /// </summary>
    internal sealed class AddinHost : IDisposable
    {
        public const string VersionKey = @"HKEY_CURRENT_USER\SOFTWARE\IronCAD\IRONCAD {0}.0\Applications\Paraflex";

        /// <summary>
        /// Under Mono the current user's registry is one folder for every process of the user; the
        /// tests keep theirs beside them, as the other test projects do.
        /// </summary>
        static AddinHost()
        {
            typeof(Registry).Assembly.GetType("Microsoft.Win32.KeyHandler")?
                .GetField("user_store", BindingFlags.NonPublic | BindingFlags.Static)?
                .SetValue(null, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "registry"));
        }

        public AddinHost(string sceneXml = "<scene name='Empty' />")
        {
            Folder = Path.Combine(Path.GetTempPath(), "icparaflex-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(OutputFolder);
            Directory.CreateDirectory(ConfigurationFolder);
            Serializer.Save(new ConfigurationLocation { ConfigurationFolder = ConfigurationFolder }, LocationFile);
            var configuration = new IcParaflexConfiguration { IniOutputPath = OutputFolder, DrillPanelsOnly = false, ExportSmartPanelsOnly = false };
            Serializer.Save(configuration, Path.Combine(ConfigurationFolder, "IcParaflexConfiguration.xml"));
            var tools = new CadToolConfiguration();
            tools.CadToolItems.Add(new CadToolItem("NONE", "No CAD tool"));
            tools.CadToolItems.Add(new CadToolItem("T8", "Drill 8 mm"));
            tools.CadToolItems.Add(new CadToolItem("F12", "Router 12 mm"));
            Serializer.Save(tools, Path.Combine(ConfigurationFolder, "CadToolConfiguration.xml"));

            // The host's version (25) starts without a last-run record.
            Registry.CurrentUser.DeleteSubKeyTree(@"SOFTWARE\IronCAD\IRONCAD 25.0\Applications\Paraflex", false);
            string scene = Path.Combine(Folder, "scene.xml");
            File.WriteAllText(scene, sceneXml);
            App = Host.Start(scene);
            timer.Tick += (s, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f != Host.Frame).ToList())
                {
                    Dialogs.Add(form.Text + ": " + TextOf(form));
                    form.Close();
                }
            };
            timer.Start();
        }

        private readonly Timer timer = new Timer { Interval = 50 };

        /// <summary>The message boxes shown so far, as "caption: text".</summary>
        public List<string> Dialogs { get; } = new List<string>();

        public string Folder { get; }
        public string OutputFolder => Path.Combine(Folder, "cam");
        public string ConfigurationFolder => Path.Combine(Folder, "config");
        public SceneApp App { get; }
        public SceneDoc Doc => Host.Doc;

        public static string LocationFile =>
            Path.Combine(Path.GetDirectoryName(typeof(AddInManager).Assembly.Location), "ConfigurationLocation.xml");

        /// <summary>An add-in as the host makes it, handed a site of this host, or none.</summary>
        public AddInManager Connect(bool init = true)
        {
            var addin = new AddInManager();
            if (init)
            {
                addin.InitSelf(new ZAddinSite(App));
            }

            return addin;
        }

        public SceneElement Element(string name) => Host.Find(name);

        public void Select(params string[] names) => Host.Select(names);

        public static void Set(object target, string field, object value) =>
            target.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).SetValue(target, value);

        public static object Call(object target, string method, params object[] args) =>
            target.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(target, args);

        private static string TextOf(Form form)
        {
            foreach (FieldInfo field in form.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic))
            {
                if (field.FieldType == typeof(string) && field.GetValue(form) is string text && text != form.Text && text.Length > 0)
                {
                    return text;
                }
            }

            return string.Empty;
        }

        public void Dispose()
        {
            timer.Dispose();
            Registry.CurrentUser.DeleteSubKeyTree(@"SOFTWARE\IronCAD\IRONCAD 25.0\Applications\Paraflex", false);
            Host.Stop();
            File.Delete(LocationFile);
            Directory.Delete(Folder, true);
        }
    }
}
