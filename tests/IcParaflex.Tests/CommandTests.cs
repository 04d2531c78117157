using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using HostScene;
using IcParaflex.Addin;
using IcParaflex.Addin.Configuration;
using IcParaflex.Addin.Custom;
using interop.ValvaVik;
using Xunit;

namespace IcParaflex.Tests
{
    /// <summary>
    /// The commands of the ribbon, each called as AddInManager's public command (what the version
    /// check guards) on a sample scene of the host.
    /// </summary>
    public class CommandTests
    {
        private const string Kitchen =
            "<scene name='Kitchen'>" +
            "  <assembly id='1' name='Cabinet'>" +
            "    <part id='2' name='Side left' size='18 560 720'>" +
            "      <shape><component kind='triVariable'><variable kind='2' index='1' value='PROPanel' /></component></shape>" +
            "      <feature id='4' name='Hole 1|T8' operation='Z_SUBTRACT' />" +
            "      <feature id='5' name='Groove' operation='Z_SUBTRACT' />" +
            "    </part>" +
            "    <part id='3' name='Side right' size='18 560 720' />" +
            "  </assembly>" +
            "</scene>";

        /// <summary>
        /// Two cabinets, the second moved and turned, each with panels and a hinge whose drill
        /// feature reaches its side.
        /// </summary>
        private const string Cabinets =
            "<scene name='Studio'>" +
            "  <assembly id='1' name='Cabinet A'>" +
            "    <part id='2' name='Side A' size='18 560 720'>" + Panel +
            "      <feature id='3' name='Shelf pin' size='5 5 10' operation='Z_SUBTRACT' />" +
            "    </part>" +
            "    <part id='4' name='Top A' size='600 560 18' position='0 0 702'>" + Panel + "</part>" +
            "    <assembly id='5' name='Hinge A' position='18 100 300'>" + Hinge + "</assembly>" +
            "  </assembly>" +
            "  <assembly id='6' name='Cabinet B' position='1500 200 0' rotation='0 0 1 90'>" +
            "    <part id='7' name='Side B' size='18 560 720'>" + Panel + "</part>" +
            "    <part id='8' name='Bottom B' size='600 560 18'>" + Panel + "</part>" +
            "    <assembly id='9' name='Hinge B' position='18 300 500'>" + Hinge + "</assembly>" +
            "  </assembly>" +
            "</scene>";

        private const string Panel = "<shape><component kind='triVariable'><variable kind='2' index='1' value='PROPanel' /></component></shape>";

        private const string Hinge =
            "<shape><component kind='triVariable'><variable kind='2' index='1' value='HWAssembly' /><variable kind='1' index='1' value='1' type='int' /></component></shape>" +
            "<part name='Cup' size='35 35 12'><shape><component kind='triVariable'><variable kind='2' index='1' value='HWComponent' /></component></shape>" +
            "  <feature name='HWDrill_1' size='35 35 13' position='5 0 0' rotation='0 1 0 -90' operation='Z_ADD' /></part>";

        /// <summary>
        /// CAM export behind 016's export licence: each part becomes &lt;name&gt;_&lt;id&gt;.ini in the
        /// output folder, holding the text that 016 made for it.
        /// </summary>
        [Fact]
        public void ExportCamWritesOneIniFilePerPart()
        {
            using (var host = new AddinHost(Kitchen))
            {
                var configuration = new IcParaflexConfiguration { IniOutputPath = host.OutputFolder, ExportSmartPanelsOnly = false };
                var okeQuery = new OKEQuery.OKEQuery();
                MethodInfo licensed = typeof(OKEQuery.OKEQuery).GetMethod("CreateIniContentLicensed", BindingFlags.Instance | BindingFlags.NonPublic);
                List<IZElement> list = Utilities.GetSelectedElementList(host.Doc, true);

                List<string> files = new ExportCam(configuration).Export(list, okeQuery, e => (StringBuilder)licensed.Invoke(okeQuery, new object[] { e }));

                string[] expected = { "Side left_" + host.Element("Side left").Id + ".ini", "Side right_" + host.Element("Side right").Id + ".ini" };
                Assert.Equal(expected, files.Select(Path.GetFileName).ToArray());
                Assert.Equal(expected, Directory.GetFiles(host.OutputFolder).Select(Path.GetFileName).OrderBy(f => f).ToArray());
                Assert.Contains("# Element Name  : Side left", File.ReadAllText(files[0]));
            }
        }

        /// <summary>
        /// With the panels-only settings (the defaults) drilling and CAM export leave out what is
        /// no panel: only the side panel reaches 016's drilling (and its refusal) and the export.
        /// </summary>
        [Fact]
        public void PanelsOnlySettingsLeaveOutWhatIsNoPanel()
        {
            using (var host = new AddinHost(Kitchen))
            {
                string file = Path.Combine(host.ConfigurationFolder, "IcParaflexConfiguration.xml");
                Serializer.Save(new IcParaflexConfiguration { IniOutputPath = host.OutputFolder }, file);
                AddInManager addin = host.Connect();
                host.Dialogs.Clear();

                host.Select("Side left", "Side right");
                addin.ApplyDrill();

                Assert.Single(host.Dialogs, d => d == "Apply drill: License not found !");
                var okeQuery = new OKEQuery.OKEQuery();
                List<string> files = new ExportCam(Serializer.Load<IcParaflexConfiguration>(file))
                    .Export(Utilities.GetSelectedElementList(host.Doc, true), okeQuery, e => new StringBuilder(e.Name));
                Assert.Equal(new[] { "Side left_" + host.Element("Side left").Id + ".ini" }, files.Select(Path.GetFileName).ToArray());
            }
        }

        /// <summary>
        /// A CAM export that 016 refuses leaves the cut features' names as they were; after a
        /// licensed one, which marks them OKENOT, Remove drill still takes out the drill hole.
        /// </summary>
        [Fact]
        public void CamExportRenamesTheCutFeaturesOnlyWhenItExports()
        {
            using (var host = new AddinHost(Cabinets))
            {
                AddInManager addin = host.Connect();
                var okeQuery = new OKEQuery.OKEQuery();
                Func<string, IZElement, object> licensed = (name, e) => typeof(OKEQuery.OKEQuery)
                    .GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(okeQuery, new object[] { e });
                Func<string[]> names = () => host.Element("Side A").Children.Select(c => c.Name).ToArray();
                licensed("ApplyDrillLicensed", host.Element("Cabinet A"));
                host.Select("Side A");

                addin.ExportCam();
                Assert.Equal(new[] { "Shelf pin", "HOLE_HWDRILL_1" }, names());

                new ExportCam(new IcParaflexConfiguration { IniOutputPath = host.OutputFolder })
                    .Export(Utilities.GetSelectedElementList(host.Doc, true), okeQuery, e => (StringBuilder)licensed("CreateIniContentLicensed", e));
                licensed("RemoveDrillLicensed", host.Element("Cabinet A"));
                Assert.Equal(new[] { "OKENOT Shelf pin" }, names());
            }
        }

        /// <summary>
        /// A panel's chamfer and blend, with an ignore string that no tool of the panel matches: with
        /// their export off they are marked OKENOT, with it on they lose the marker.
        /// </summary>
        [Fact]
        public void CamExportMarksChamfersAndBlendsOnlyWhenTheirExportIsOff()
        {
            using (var host = new AddinHost(Kitchen))
            {
                SceneElement side = host.Element("Side left");
                host.Doc.Add(side, new SceneElement(eZElementType.zChamfer, "Chamfer 1"));
                host.Doc.Add(side, new SceneElement(eZElementType.zBlend, "Blend 1"));
                var configuration = new IcParaflexConfiguration { IniOutputPath = host.OutputFolder, IgnoreChamferExportCadTool = "T9", IgnoreBlendExportCadTool = "T9" };
                Func<string[]> export = () =>
                {
                    new ExportCam(configuration).Export(new List<IZElement> { side }, new OKEQuery.OKEQuery(), e => new StringBuilder(e.Name));
                    return side.Children.Skip(2).Select(c => c.Name).ToArray();
                };

                configuration.ExportChamfer = configuration.ExportBlend = false;
                Assert.Equal(new[] { "OKENOT Chamfer 1", "OKENOT Blend 1" }, export());
                configuration.ExportChamfer = configuration.ExportBlend = true;
                Assert.Equal(new[] { "chamfer 1", "blend 1" }, export());
            }
        }

        /// <summary>
        /// Apply drill with nothing selected, on a scene not drilled yet, finds no assembly with
        /// hwdrill parts and drills the whole scene: the panels the hinges reach are drilled.
        /// </summary>
        [Fact]
        public void ApplyDrillWithNoSelectionDrillsThePanelsOfTheCabinets()
        {
            using (var host = new AddinHost(Cabinets))
            {
                var okeQuery = new OKEQuery.OKEQuery();
                MethodInfo licensed = typeof(OKEQuery.OKEQuery).GetMethod("ApplyDrillLicensed", BindingFlags.Instance | BindingFlags.NonPublic);

                new Drilling(new IcParaflexConfiguration()).ApplyDrill(Utilities.GetSelectedElementListForHWDrill(host.Doc), okeQuery, e => licensed.Invoke(okeQuery, new object[] { e }));

                Assert.Equal(new[] { "Shelf pin", "HOLE_HWDRILL_1" }, host.Element("Side A").Children.Select(c => c.Name).ToArray());
                Assert.Equal(new[] { "HOLE_HWDRILL_1" }, host.Element("Side B").Children.Select(c => c.Name).ToArray());
            }
        }

        /// <summary>
        /// Remove drill with nothing selected hands over the assemblies whose parts carry drill
        /// holes, both cabinets and not the plain block, and takes out the holes of both.
        /// </summary>
        [Fact]
        public void RemoveDrillWithNoSelectionHandsOverTheDrilledCabinets()
        {
            using (var host = new AddinHost(Cabinets.Replace("</scene>", "<part id='10' name='Block' size='100 100 100' position='3000 0 0' /></scene>")))
            {
                var okeQuery = new OKEQuery.OKEQuery();
                AddinHost.Call(okeQuery, "ApplyDrillLicensed", new object[] { null });

                List<IZElement> list = Utilities.GetSelectedElementListForHWDrill(host.Doc);
                list.ForEach(e => AddinHost.Call(okeQuery, "RemoveDrillLicensed", e));

                Assert.Equal(new[] { "Cabinet A", "Cabinet B" }, list.Select(e => e.Name).ToArray());
                Assert.Equal(new[] { "Shelf pin" }, host.Element("Side A").Children.Select(c => c.Name).ToArray());
                Assert.Empty(host.Element("Side B").Children);
            }
        }

        /// <summary>
        /// Apply drill on two selected linked copies of a cabinet hands over the first only.
        /// </summary>
        [Fact]
        public void ApplyDrillOnLinkedCopiesHandsOverTheFirstOnly()
        {
            using (var host = new AddinHost(Cabinets.Replace("name='Cabinet A'", "name='Cabinet A' link='1'").Replace("name='Cabinet B'", "name='Cabinet B' link='1'")))
            {
                var drilled = new List<string>();
                host.Select("Cabinet A", "Cabinet B");

                new Drilling(new IcParaflexConfiguration { DrillPanelsOnly = false }).ApplyDrill(Utilities.GetSelectedElementListForHWDrill(host.Doc), new OKEQuery.OKEQuery(), e => drilled.Add(e.Name));

                Assert.Equal(new[] { "Cabinet A" }, drilled);
            }
        }

        /// <summary>The commands that need 016's licences show its refusal and change nothing.</summary>
        [Fact]
        public void LicensedCommandsShowTheRefusal()
        {
            using (var host = new AddinHost(Kitchen))
            {
                AddInManager addin = host.Connect();
                host.Dialogs.Clear();
                host.Select("Side left");

                addin.ExportCam();
                addin.ApplyDrill();
                addin.RemoveDrill();
                addin.OpenLibrary();
                addin.OpenPanelManager();
                addin.ConvertToPanel();

                Assert.Equal(new[] { "CAM export", "Apply drill", "Remove drill", "Library", "Panel manager", "Panel manager" },
                    host.Dialogs.Where(d => d.EndsWith(": License not found !")).Select(d => d.Substring(0, d.IndexOf(':'))).ToArray());
                Assert.Empty(Directory.GetFiles(host.OutputFolder));
            }
        }

        /// <summary>Panel manager and convert to panel want exactly one element, not two.</summary>
        [Fact]
        public void PanelCommandsWantOneElement()
        {
            using (var host = new AddinHost(Kitchen))
            {
                AddInManager addin = host.Connect();
                host.Dialogs.Clear();

                host.Select("Side left", "Side right");
                addin.OpenPanelManager();
                addin.ConvertToPanel();

                Assert.Equal(new[] { "Panel manager: Select exactly one panel.", "Convert to panel: Select exactly one panel." },
                    host.Dialogs.Where(d => !d.StartsWith("Paraflex")).ToArray());
            }
        }

        /// <summary>On an empty scene each command that works on a selection asks for one.</summary>
        [Fact]
        public void CommandsOnAnEmptySceneAskForASelection()
        {
            using (var host = new AddinHost())
            {
                AddInManager addin = host.Connect();
                host.Dialogs.Clear();

                addin.ExportCam();
                addin.UpdatePatterns();
                addin.OpenPanelManager();
                addin.ConvertToPanel();
                addin.SetHWDrill();

                Assert.Equal(new[]
                {
                    "CAM export: Select the elements to export.",
                    "IcParaflex: Select a part or an assembly.",
                    "Panel manager: Select exactly one panel.",
                    "Convert to panel: Select exactly one panel.",
                    "IcParaflex: Select one or more features.",
                }, host.Dialogs);
            }
        }

        /// <summary>
        /// HW drill marks the selected features (a CAD tool after "|" stays) and leaves a marked
        /// one as it is.
        /// </summary>
        [Fact]
        public void HWDrillMarksTheSelectedFeatures()
        {
            using (var host = new AddinHost(Kitchen))
            {
                AddInManager addin = host.Connect();

                host.Select("Hole 1|T8", "Groove");
                addin.SetHWDrill();
                addin.SetHWDrill();

                Assert.Equal("HWDrill Hole 1|T8", host.Element("HWDrill Hole 1|T8").Name);
                Assert.Equal("HWDrill Groove", host.Element("HWDrill Groove").Name);
                Assert.True(Utilities.AssemblyHasPartsWithHWDrill(host.Element("Cabinet")));
            }
        }

        /// <summary>
        /// Picking a CAD tool in the combo writes "|&lt;code&gt;" after the selected feature's name in
        /// place of the tool it had; item 0 takes the tool off.
        /// </summary>
        [Fact]
        public void ComboPickSetsTheCadToolOfTheSelectedFeatures()
        {
            using (var host = new AddinHost(Kitchen))
            {
                AddInManager addin = host.Connect();
                host.Select("Hole 1|T8", "Groove");
                var select = (Action<int, string>)((pos, item) =>
                    AddinHost.Call(addin, "AddOnComboCadTool_OnComboBoxSelectItem", pos, item, false));

                select(2, "[02] F12 - Router 12 mm");
                Assert.Equal(new[] { "Hole 1|F12", "Groove|F12" }, host.Element("Side left").Children.Select(c => c.Name).ToArray());

                select(0, "[00] NONE - No CAD tool");
                Assert.Equal(new[] { "Hole 1", "Groove" }, host.Element("Side left").Children.Select(c => c.Name).ToArray());
            }
        }

        /// <summary>
        /// Update patterns sets count and spacing of a pattern named "_L/32/#3/5" on a 600 mm
        /// part: 3 holes over 600 - 32 - 5 mm; a name that is no valid code is reported.
        /// </summary>
        [Fact]
        public void UpdatePatternsFollowsThePatternCode()
        {
            using (var host = new AddinHost())
            {
                var part = host.Doc.Add(host.Doc.Root, new SceneElement(eZElementType.Z_ELEMENT_PART, "Back") { Size = new[] { 0.6, 0.018, 0.72 } });
                host.Doc.Add(part, new SceneElement(eZElementType.Z_ELEMENT_FEATURE, "Box") { Size = new[] { 0.6, 0.018, 0.72 } });
                var pattern = host.Doc.Add(part, new SceneElement(eZElementType.Z_ELEMENT_PATTERN, "_L/32/#3/5 (holes)"));
                host.Doc.Add(pattern, new SceneElement(eZElementType.Z_ELEMENT_FEATURE, "Hole"));
                var wrong = host.Doc.Add(part, new SceneElement(eZElementType.Z_ELEMENT_PATTERN, "_L/32/0/5"));
                host.Doc.Add(wrong, new SceneElement(eZElementType.Z_ELEMENT_FEATURE, "Hole"));
                AddInManager addin = host.Connect();
                host.Dialogs.Clear();

                addin.UpdatePatterns();

                Assert.Equal(3, (int)pattern.GetNumber(eZPatternParamType.zNumber));
                Assert.Equal(0.2815, (double)pattern.GetDistance(eZPatternParamType.zDistance), 6);
                Assert.False(wrong.PatternParams.Any());
                Assert.Contains(host.Dialogs, d => d.Contains("[_L/32/0/5] on [Back] is not valid"));
            }
        }
    }
}
