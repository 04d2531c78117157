// Stand-in for the CAD host's in-memory scene behind the API interfaces: application, scene
// documents, elements (assemblies, parts, features, wires) with ids, names, types, children,
// attribute sets, custom and BOM properties, box-shaped bodies, transforms, selection and
// configurations. Lengths are metres (the parts multiply by 1000 for millimetres); angles degrees.
// A scene is read from and written to a plain XML file (SceneXml). See Automation.cs for the
// late-bound objects (page, tree shapes, shapes, components, drag-drop hook).
using System;
using System.Collections.Generic;
using System.Linq;
using interop.ValvaVik;

namespace HostScene
{
    /// <summary>The running host application: API (IZBaseApp and friends) and automation
    /// (ZIronCADApp, hWnd, ActivePage ...) in one object.</summary>
    public class SceneApp : IZBaseApp, IZBaseAppOptions, IZBaseAppSetups, IZMathUtility, IZObjectCreator
    {
        private readonly List<SceneDoc> docs = new List<SceneDoc>();
        private SceneDoc active;
        private readonly SceneFrame frame;

        public SceneApp()
        {
            frame = new SceneFrame(this);
            AttributeMgr = new SceneAttributeMgr();
        }

        /// <summary>Returns the host window's handle (set by the host start to its frame's Handle).</summary>
        public Func<IntPtr> WindowHandle { get; set; } = () => IntPtr.Zero;
        /// <summary>Returns the host window's bounds (left, top, right, bottom).</summary>
        public Func<int[]> WindowRect { get; set; } = () => new[] { 0, 0, 1024, 768 };

        public IReadOnlyList<SceneDoc> Documents => docs;

        public SceneDoc AddDocument(SceneDoc doc)
        {
            doc.App = this;
            docs.Add(doc);
            active = doc;
            return doc;
        }

        public void CloseDocument(SceneDoc doc)
        {
            docs.Remove(doc);
            if (active == doc) active = docs.LastOrDefault();
        }

        public SceneDoc ActiveSceneDoc { get => active; set => active = value; }

        // ---- IZBaseApp ----
        /// <summary>The active document; setting it activates an open document.</summary>
        public IZSceneDoc ActiveDoc
        {
            get => active;
            set { if (value is SceneDoc d && docs.Contains(d)) active = d; }
        }
        public string ApplicationVersion => "25.0";
        public IZAttributeMgr AttributeMgr { get; }
        public IZFrame Frame => frame;
        /// <summary>The host stand-in reports no add-in licence flags.</summary>
        public int GetAddinLicenseType(int addinId) => 0;
        public object GetAllOpenDocs() => docs.Cast<object>().ToArray();
        public int GetOpenDocsCount() => docs.Count;
        public IZDoc GetOpenDocByName(string name) =>
            docs.FirstOrDefault(d => string.Equals(d.FilePath, name, StringComparison.OrdinalIgnoreCase)
                                  || string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase)
                                  || string.Equals(System.IO.Path.GetFileName(d.FilePath ?? ""), System.IO.Path.GetFileName(name), StringComparison.OrdinalIgnoreCase));
        public IZDoc OpenFile(string fileName, bool readOnly) => AddDocument(SceneXml.Load(fileName));
        public IZDoc OpenNewDoc(eZDocType type, bool useTemplate, bool visible, string template)
        {
            var doc = new SceneDoc { DocType = type, Name = "Scene" + (docs.Count + 1) };
            return AddDocument(doc);
        }
        public void RunCommand(eZCommand command) { active?.Update(); }
        public ZEnvironmentMgr EnvironmentMgr { get; } = new ZEnvironmentMgr();

        // ---- IZBaseAppOptions / Setups ----
        public ZGeneralOptions General { get; } = new ZGeneralOptions();
        public bool SilentMode { get; set; }
        public ZObjExportSetup ObjExportSetup { get; } = new ZObjExportSetup();
        public ZIgesExportSetup IgesExportSetup { get; } = new ZIgesExportSetup();

        // ---- IZMathUtility / IZObjectCreator ----
        public IZMathMatrix CreateMathMatrix(object data) => new ZMathMatrix(ZMathMatrix.ToDoubles(data));
        public IZCameraUtil CreateCameraUtil(object centerOfInterest, object position, object up) =>
            new ZCameraUtil(centerOfInterest, position, up);

        // ---- automation (late-bound) ----
        public SceneApp ZIronCADApp => this;
        public SceneApp ZInovateApp => this;
        public long hWnd => WindowHandle().ToInt64();
        public Page ActivePage => active?.Page;
        public string version => "25";
        public string value => "IRONCAD";
        public int dialogprecision => General.DialogPrecision;
    }

    public class SceneFrame : IZFrame
    {
        private readonly SceneApp app;
        internal SceneFrame(SceneApp app) { this.app = app; }
        public long HWND => app.WindowHandle().ToInt64();
        public void GetWindowRect(ref int left, ref int top, ref int right, ref int bottom)
        {
            int[] r = app.WindowRect();
            left = r[0]; top = r[1]; right = r[2]; bottom = r[3];
        }
    }

    /// <summary>A scene document: a root element (the session) whose children are the scene's
    /// top-level elements.</summary>
    public class SceneDoc : IZSceneDoc, IZSceneDocUtility
    {
        private int nextId = 1;
        private readonly Dictionary<int, SceneElement> byId = new Dictionary<int, SceneElement>();
        private int childCursor = -1;

        public SceneDoc()
        {
            Root = new SceneElement(eZElementType.Z_ELEMENT_SESSION, "Scene") { Doc = this };
            Root.Id = 0;
            Page = new Page(this);
            Selection = new SceneSelection(this);
            Configurations = new SceneConfigurationMgr(this);
            DocProperties = new SceneDocProperties();
            CameraMgr = new ZCameraMgr();
            FileGUID = Guid.NewGuid().ToString("B").ToUpperInvariant();
        }

        public SceneApp App { get; internal set; }
        public SceneElement Root { get; }
        public Page Page { get; }
        public SceneSelection Selection { get; }
        public SceneConfigurationMgr Configurations { get; }
        public SceneDocProperties DocProperties { get; }
        public string FilePath { get; set; }
        public eZDocType DocType { get; set; } = eZDocType.Z_SCENE;
        public bool IsClosed { get; private set; }

        /// <summary>Adds an element (and its subtree) under parent, giving ids to those without one.</summary>
        public SceneElement Add(SceneElement parent, SceneElement element)
        {
            element.Parent = parent ?? Root;
            element.Parent.Children.Add(element);
            Register(element);
            Modified = true;
            return element;
        }

        internal void Register(SceneElement e)
        {
            var all = new[] { e }.Concat(e.Descendants()).Where(x => x != Root).ToList();
            var fresh = new List<SceneElement>();
            foreach (var x in all)
            {
                x.Doc = this;
                if (x.Id > 0 && (!byId.TryGetValue(x.Id, out var other) || other == x)) { byId[x.Id] = x; nextId = Math.Max(nextId, x.Id + 1); }
                else fresh.Add(x);
            }
            foreach (var x in fresh) { x.Id = nextId++; byId[x.Id] = x; }
            if (e == Root) e.Doc = this;
        }

        internal void Unregister(SceneElement e)
        {
            byId.Remove(e.Id);
            Selection.Remove(e);
            foreach (var c in e.Children) Unregister(c);
        }

        public SceneElement Find(int id) => id == 0 ? Root : (byId.TryGetValue(id, out var e) ? e : null);
        public SceneElement FindByName(string name) => AllElements().FirstOrDefault(e => e.Name == name);
        public IEnumerable<SceneElement> AllElements() => Root.Descendants();

        // ---- IZDoc ----
        public string Name { get; set; } = "Scene";
        public eZDocType Type => DocType;
        public string FileGUID { get; set; }
        public bool Modified { get; set; }
        public void SetModifiedFlag(bool modified) { Modified = modified; }
        public void Close2(bool discardChanges) { IsClosed = true; App?.CloseDocument(this); }
        public IZCustomDocPropertiesMgr CustomDocPropertiesMgr => DocProperties;

        // ---- IZSceneDoc ----
        public IZSelectionMgr SelectionMgr => Selection;
        public IZConfigurationMgr ConfigurationMgr => Configurations;
        public ZWindowMgr WindowMgr => new ZWindowMgr(App, new ZWindow(() => App?.hWnd ?? 0));
        public ZCameraMgr CameraMgr { get; }
        public IZElement GetTopElement() => Root;
        public object[] GetChildElements() => Root.Children.Cast<object>().ToArray();
        public int GetChildrenElementsCount() => Root.Children.Count;
        public IZElement GetFirstChild() { childCursor = 0; return Root.Children.Count > 0 ? Root.Children[0] : null; }
        public IZElement GetNextChild()
        {
            if (childCursor < 0) return null;
            childCursor++;
            return childCursor < Root.Children.Count ? Root.Children[childCursor] : null;
        }

        /// <summary>Imports the top-level elements of a scene file as one element (an assembly
        /// holding them, or the single element when there is one).</summary>
        public IZElement ImportModel(string fileName, bool asLink = false)
        {
            var imported = SceneXml.LoadElement(fileName);
            Add(Root, imported);
            return imported;
        }

        public IZWire CreateWire()
        {
            var wire = new SceneElement(eZElementType.Z_ELEMENT_WIRE, "Wire");
            Add(Root, wire);
            return wire;
        }

        public int UpdateCount { get; private set; }
        public void Redraw() { UpdateCount++; }
        public void Update() { UpdateCount++; }
        public void UpdateBrowser(uint flags) { UpdateCount++; }
        public void UpdateGraphics(uint flags) { UpdateCount++; }

        public void ExportImage2(string fileName, eZImageFormat format, int width, int height, bool fit, object elementIds)
        {
            var ids = elementIds == null ? null : new HashSet<int>(((System.Collections.IEnumerable)elementIds).Cast<object>().Select(Convert.ToInt32));
            SceneImage.Write(this, fileName, format, width, height, ids);
        }

        // ---- IZSceneDocUtility ----
        public IZElement GetElementById(int id) => Find(id);
    }

    public class SceneSelection : IZSelectionMgr
    {
        private readonly SceneDoc doc;
        private readonly List<SceneElement> items = new List<SceneElement>();
        internal SceneSelection(SceneDoc doc) { this.doc = doc; }

        public IReadOnlyList<SceneElement> Items => items;
        public void Add(SceneElement e) { if (e != null && !items.Contains(e)) items.Add(e); }
        public void Remove(SceneElement e) { items.Remove(e); }
        public void Clear() { items.Clear(); }

        public bool SelectionsAvailable => items.Count > 0;
        public object[] GetSelectedElements() => items.Cast<object>().ToArray();
        public void RemoveAllFromSelection() => Clear();
        public void AddElementToSelection(IZElement element, bool update) => Add(element as SceneElement);
        public void RemoveElementFromSelection(IZElement element) => Remove(element as SceneElement);
        public IZArray GetSelectedElementsZArray() => new ZArray(items);
        public void HideSelectedElements() { foreach (var e in items) e.Hidden = true; }
        public void UnhideAllElements() { foreach (var e in doc.AllElements()) e.Hidden = false; }
    }

    public class SceneConfiguration : IZConfiguration
    {
        private readonly SceneConfigurationMgr mgr;
        internal SceneConfiguration(SceneConfigurationMgr mgr, string name, bool isDefault) { this.mgr = mgr; Name = name; IsDefault = isDefault; }

        /// <summary>Suppression state per element id, applied on activation.</summary>
        public Dictionary<int, bool> Suppressed { get; } = new Dictionary<int, bool>();
        public string Name { get; set; }
        public bool IsDefault { get; internal set; }
        public void Activate(bool update) => mgr.Activate(this);
    }

    public class SceneConfigurationMgr : IZConfigurationMgr
    {
        private readonly SceneDoc doc;
        internal SceneConfigurationMgr(SceneDoc doc)
        {
            this.doc = doc;
            var def = new SceneConfiguration(this, "Default", true);
            All.Add(def);
            Active = def;
        }

        public List<SceneConfiguration> All { get; } = new List<SceneConfiguration>();
        public SceneConfiguration Active { get; internal set; }

        public SceneConfiguration Add(string name, bool isDefault)
        {
            var c = new SceneConfiguration(this, name, isDefault);
            if (isDefault) foreach (var o in All) o.IsDefault = false;
            All.Add(c);
            return c;
        }

        internal void Activate(SceneConfiguration c)
        {
            foreach (var kv in c.Suppressed) doc.Find(kv.Key)?.SetSuppressState(kv.Value);
            Active = c;
        }

        public IZConfiguration DefaultConfiguration => All.FirstOrDefault(c => c.IsDefault) ?? All.FirstOrDefault();
        public IZConfiguration ActiveConfiguration => Active;
    }

    public class SceneDocProperties : IZCustomDocPropertiesMgr
    {
        private readonly List<KeyValuePair<string, object>> props = new List<KeyValuePair<string, object>>();
        public int PropertyCount => props.Count;
        public string GetPropertyNameAtIndex(int index) => props[index].Key;
        public IEnumerable<KeyValuePair<string, object>> All => props;
        public object this[string name]
        {
            get { int i = props.FindIndex(p => p.Key == name); return i < 0 ? null : props[i].Value; }
            set
            {
                int i = props.FindIndex(p => p.Key == name);
                if (i < 0) props.Add(new KeyValuePair<string, object>(name, value));
                else props[i] = new KeyValuePair<string, object>(name, value);
            }
        }
    }

    public class SceneAttribute : IZAttribute
    {
        public SceneAttribute(string name, object value) { Name = name; AttributeValue = value; }
        public string Name { get; }
        public object AttributeValue { get; set; }
    }

    public class SceneAttributeSet : IZAttributeSet
    {
        public SceneAttributeSet(string name) { Name = name; }
        public string Name { get; }
        public List<SceneAttribute> Attributes { get; } = new List<SceneAttribute>();

        /// <summary>Adds the attribute, or overwrites its value when it exists.</summary>
        public void Add(string name, object value, bool persistent = false)
        {
            var a = Attributes.FirstOrDefault(x => x.Name == name);
            if (a == null) Attributes.Add(new SceneAttribute(name, value)); else a.AttributeValue = value;
        }

        /// <summary>The attribute of that name; throws when it is missing, as the callers expect
        /// (they read it inside Try).</summary>
        public IZAttribute this[string name] =>
            Attributes.FirstOrDefault(x => x.Name == name) ?? throw new ArgumentException("No attribute " + name + " in set " + Name);
    }

    public class SceneAttributeMgr : IZAttributeMgr
    {
        public List<SceneAttributeSet> Sets { get; } = new List<SceneAttributeSet>();
        public IZAttributeSet GetAttributeSet(string name) => Sets.FirstOrDefault(s => s.Name == name);
        public IZAttributeSet CreateAttributeSet(string name)
        {
            var s = Sets.FirstOrDefault(x => x.Name == name);
            if (s == null) Sets.Add(s = new SceneAttributeSet(name));
            return s;
        }
        public void RemoveAttributeSet(string name) => Sets.RemoveAll(s => s.Name == name);
    }

    public class SceneCustomPropMgr : IZCustomPropMgr
    {
        public List<KeyValuePair<string, object>> Props { get; } = new List<KeyValuePair<string, object>>();
        public int Count => Props.Count;
        public void GetAt(int index, out string name, out object value) { name = Props[index].Key; value = Props[index].Value; }
        public object GetValueByName(string name)
        {
            int i = Props.FindIndex(p => p.Key == name);
            if (i < 0) throw new ArgumentException("No custom property " + name);
            return Props[i].Value;
        }
        public void AddCustomProp(string name, object value, bool overwrite)
        {
            int i = Props.FindIndex(p => p.Key == name);
            if (i < 0) Props.Add(new KeyValuePair<string, object>(name, value));
            else if (overwrite) Props[i] = new KeyValuePair<string, object>(name, value);
        }
        public void RemoveAt(int index) => Props.RemoveAt(index);
        public void RemoveByName(string name) => Props.RemoveAll(p => p.Key == name);
    }
}
