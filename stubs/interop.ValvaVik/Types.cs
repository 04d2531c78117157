// Stand-in for the host API's small classes reached through property chains (options, export
// setups, window and camera managers, the ZArray collection) and the add-in/ribbon API that the
// host hands an add-in in InitSelf (site, command handlers, ribbon bar, combo boxes).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;

namespace interop.ValvaVik
{
    public class ZGeneralOptions
    {
        public int DialogPrecision { get; set; } = 4;
    }

    public class ZObjExportSetup
    {
        public eZEndOfLineType EndOfLine { get; set; }
        public bool GroupObjectsByMaterial { get; set; }
        public bool OutputMaterialFile { get; set; }
        public bool OutputTextureCoordinate { get; set; }
        public bool OutputTextureManifest { get; set; }
        public bool Tessellate { get; set; }
        public int MaxVertexNumForTessellate { get; set; }
    }

    public class ZIgesExportSetup
    {
        public bool AllSurfaceAsNurbs { get; set; }
        public eZIgesOutputFormat OutputFormat { get; set; }
    }

    /// <summary>A scene document's window list; ActiveWindow.HWND is the host frame's handle.</summary>
    public class ZWindowMgr
    {
        internal ZWindowMgr(IZBaseApp app, ZWindow window) { Application = app; ActiveWindow = window; }
        public IZBaseApp Application { get; }
        public ZWindow ActiveWindow { get; }
    }

    public class ZWindow
    {
        private readonly Func<long> hwnd;
        internal ZWindow(Func<long> hwnd) { this.hwnd = hwnd; }
        public long HWND => hwnd();
    }

    public class ZCameraMgr
    {
        public ZCameraMgr() { ActiveCamera = new ZCamera(); }
        public ZCamera ActiveCamera { get; }
    }

    public class ZCamera : IZCamera
    {
        public object Position { get; set; } = new double[] { 1, -1, 1 };
        public object CenterOfInterest { get; set; } = new double[] { 0, 0, 0 };
        public object Up { get; set; } = new double[] { 0, 0, 1 };
        public double FieldOfView { get; set; } = 0.5;
    }

    /// <summary>Spins a camera position about its centre of interest (real rotation).</summary>
    public class ZCameraUtil : IZCameraUtil
    {
        private double[] coi, pos, up;

        public ZCameraUtil(object centerOfInterest, object position, object up)
        {
            coi = (double[])ZMathMatrix.ToDoubles(centerOfInterest).Clone();
            pos = (double[])ZMathMatrix.ToDoubles(position).Clone();
            this.up = (double[])ZMathMatrix.ToDoubles(up).Clone();
        }

        /// <summary>Tilts the view down by angle (radians): rotates the eye about the camera's
        /// right axis through the centre of interest.</summary>
        public void SpinDown(double angle)
        {
            double[] d = { pos[0] - coi[0], pos[1] - coi[1], pos[2] - coi[2] };
            double[] right = Cross(d, up);
            double len = Math.Sqrt(Dot(right, right));
            if (len < 1e-15) return;
            for (int i = 0; i < 3; i++) right[i] /= len;
            d = Rotate(d, right, angle);
            up = Rotate(up, right, angle);
            for (int i = 0; i < 3; i++) pos[i] = coi[i] + d[i];
        }

        public void GetData(ref object centerOfInterest, ref object position, ref object up)
        {
            centerOfInterest = coi.Clone(); position = pos.Clone(); up = this.up.Clone();
        }

        private static double Dot(double[] a, double[] b) => a[0] * b[0] + a[1] * b[1] + a[2] * b[2];
        private static double[] Cross(double[] a, double[] b) =>
            new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        private static double[] Rotate(double[] v, double[] k, double a)
        {
            double c = Math.Cos(a), s = Math.Sin(a), kv = Dot(k, v);
            double[] kxv = Cross(k, v);
            var r = new double[3];
            for (int i = 0; i < 3; i++) r[i] = v[i] * c + kxv[i] * s + k[i] * kv * (1 - c);
            return r;
        }
    }

    /// <summary>The host's array object: Count(out n), Get(i, out item), 0-based.</summary>
    public class ZArray : IZArray, IEnumerable
    {
        private readonly List<object> items;
        public ZArray(IEnumerable<object> items) { this.items = new List<object>(items); }
        public void Count(out int count) { count = items.Count; }
        public void Get(int index, out object item) { item = items[index]; }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    // ---- add-in and ribbon API ----

    public enum eZEnvType { Z_ENV_SCENE = 0, Z_ENV_DRAWING = 1 }
    public enum eZRibbonBarType { Z_RIBBONBAR = 0 }

    public delegate void _IZCommandEvents_OnClickEventHandler();
    public delegate void _IZCommandEvents_OnUpdateEventHandler();
    public delegate void _IZCommandEvents_OnComboBoxSelectItemEventHandler(int pos, string item, out bool overrideSelection);

    /// <summary>What a ribbon control shows; made by the site with each command handler.</summary>
    public class ZControlDescriptor
    {
        public string Id { get; internal set; }
        public string Name { get; internal set; }
        public string Description { get; internal set; }
        public string Tooltip { get; internal set; }
        public object SmallImage { get; internal set; }
        public object LargeImage { get; internal set; }
    }

    /// <summary>A ribbon command. The host raises OnUpdate before OnClick; a disabled command
    /// does nothing (see Click).</summary>
    public class ZCommandHandler
    {
        public ZControlDescriptor ControlDescriptor { get; internal set; }
        public bool Enabled { get; set; } = true;
        public bool Checked { get; set; }
        public ZRibbonComboBox ComboBox { get; internal set; }

        public event _IZCommandEvents_OnClickEventHandler OnClick;
        public event _IZCommandEvents_OnUpdateEventHandler OnUpdate;
        public event _IZCommandEvents_OnComboBoxSelectItemEventHandler OnComboBoxSelectItem;

        /// <summary>Does what a user's click on the control does: OnUpdate, then OnClick when enabled.
        /// Returns whether OnClick ran.</summary>
        public bool Click()
        {
            OnUpdate?.Invoke();
            if (!Enabled) return false;
            OnClick?.Invoke();
            return true;
        }

        /// <summary>Does what picking item pos of this command's combo box does.</summary>
        public bool SelectComboItem(int pos)
        {
            OnUpdate?.Invoke();
            if (!Enabled || ComboBox == null) return false;
            string text = ComboBox.GetItem(pos);
            bool overrideSelection = false;
            OnComboBoxSelectItem?.Invoke(pos, text, out overrideSelection);
            if (!overrideSelection) ComboBox.CurSel = pos;
            return true;
        }
    }

    public class ZRibbonComboBox : IZRibbonComboBox
    {
        private readonly List<string> items = new List<string>();
        public ZRibbonComboBox(ZCommandHandler handler, int width) { Handler = handler; Width = width; }
        public ZCommandHandler Handler { get; }
        public int Width { get; }
        public int Count => items.Count;
        public int CurSel { get; set; } = -1;
        public void InsertItem(int index, string text)
        {
            if (index < 0 || index > items.Count) items.Add(text); else items.Insert(index, text);
        }
        public string GetItem(int index) => items[index];
        public IList<string> Items => items.AsReadOnly();
    }

    public class ZRibbonBar
    {
        public List<object> Controls { get; } = new List<object>();
        public void AddButton(ZControlDescriptor descriptor) { Controls.Add(descriptor); }
        public ZRibbonComboBox AddComboBox(ZControlDescriptor descriptor, int width)
        {
            var handler = ZAddinSite.HandlerOf(descriptor);
            var box = new ZRibbonComboBox(handler, width);
            if (handler != null) handler.ComboBox = box;
            Controls.Add(box);
            return box;
        }
    }

    public interface IZEnvironment
    {
        ZRibbonBar GetRibbonBar(eZRibbonBarType type);
    }

    public class ZEnvironment : IZEnvironment
    {
        public ZRibbonBar RibbonBar { get; } = new ZRibbonBar();
        public ZRibbonBar GetRibbonBar(eZRibbonBarType type) => RibbonBar;
    }

    public class ZEnvironmentMgr
    {
        private readonly Dictionary<eZEnvType, ZEnvironment> envs = new Dictionary<eZEnvType, ZEnvironment>();
        public IZEnvironment get_Environment(eZEnvType type)
        {
            if (!envs.TryGetValue(type, out var env)) envs[type] = env = new ZEnvironment();
            return env;
        }
    }

    /// <summary>The site the host hands an add-in in IZAddinServer.InitSelf.</summary>
    public class ZAddinSite
    {
        private static readonly Dictionary<ZControlDescriptor, ZCommandHandler> handlers = new Dictionary<ZControlDescriptor, ZCommandHandler>();

        public ZAddinSite(IZBaseApp application) { Application = application; }

        public IZBaseApp Application { get; }

        /// <summary>Every command handler the add-in made, by id, in order.</summary>
        public List<ZCommandHandler> CommandHandlers { get; } = new List<ZCommandHandler>();

        public ZCommandHandler CreateCommandHandler(string id, string name, string description, string tooltip, object smallImage, object largeImage)
        {
            var d = new ZControlDescriptor { Id = id, Name = name, Description = description, Tooltip = tooltip, SmallImage = smallImage, LargeImage = largeImage };
            var h = new ZCommandHandler { ControlDescriptor = d };
            lock (handlers) handlers[d] = h;
            CommandHandlers.Add(h);
            return h;
        }

        public ZCommandHandler FindCommand(string idOrName) =>
            CommandHandlers.Find(h => string.Equals(h.ControlDescriptor.Id, idOrName, StringComparison.OrdinalIgnoreCase))
            ?? CommandHandlers.Find(h => string.Equals(h.ControlDescriptor.Name, idOrName, StringComparison.OrdinalIgnoreCase));

        internal static ZCommandHandler HandlerOf(ZControlDescriptor d)
        {
            lock (handlers) return d != null && handlers.TryGetValue(d, out var h) ? h : null;
        }
    }
}
