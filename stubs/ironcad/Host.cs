// Stand-in for the CAD host's start: what the host does for a user, as a small public API that
// the ironcad.exe command line (Program.cs) and the parts' tests both use, in process.
//
//   var app  = Host.Start("cabinet.scene.xml");         // opens a scene (null: an empty one),
//                                                      // registers "IronCAD.Application" for
//                                                      // GetObject and makes the frame window
//   var hook = Host.Hook("Side left", shift: true);     // a drag-drop hook for a drop on element
//                                                      // "Side left" (id or name; null: empty space)
//   Host.Drop("SollaTra.Hardware", "OnDragDropStartHWReplacement", hook);
//                                                      // drops a catalog item: makes the class from
//                                                      // its ProgId (or {CLSID}) and calls the method
//   Host.DoubleClick("Hinge");                          // double-click / drop / post-update on a shape:
//   Host.DropOnShape("Hinge", hook); Host.PostUpdate("Hinge");  // calls DblClick / DropHook /
//                                                      // PostUpdate of the class the shape names
//   Host.Save("out.scene.xml");                         // writes the scene back
//   Host.Stop();                                        // closes the frame, revokes the registration
//
// Host.App (SceneApp), Host.Doc (SceneDoc) and Host.Find(idOrName) (SceneElement) give the scene;
// Host.CreateObject(progIdOrClsid) makes an add-in class; Host.AddinFolders lists where add-in
// assemblies are looked for besides the loaded ones (the exe's folder is always searched).
// Lengths are metres in the API (IZ*, Host.Hook's point) and millimetres in scene files and in the
// automation objects (shape positions, size boxes, hit and pick points).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DordaTra;
using HostScene;
using interop.ValvaVik;

namespace IronCADHost
{
    public static class Host
    {
        public const string ApplicationProgId = "IronCAD.Application";

        public static SceneApp App { get; private set; }
        public static MainFrame Frame { get; private set; }
        public static SceneDoc Doc => App?.ActiveSceneDoc;
        public static List<string> AddinFolders { get; } = new List<string>();

        /// <summary>Starts the host: a new application with the scene file opened (or an empty
        /// scene), its frame window (handle = the application's hwnd) and the registration that
        /// GetObject(, "IronCAD.Application") reads.</summary>
        public static SceneApp Start(string sceneFile = null)
        {
            if (App != null) Stop();
            App = new SceneApp();
            if (sceneFile != null) App.AddDocument(SceneXml.Load(sceneFile));
            else App.OpenNewDoc(eZDocType.Z_SCENE, false, true, "");
            Frame = new MainFrame(App);
            IntPtr handle = Frame.Handle;
            App.WindowHandle = () => Frame != null && !Frame.IsDisposed ? Frame.Handle : IntPtr.Zero;
            App.WindowRect = () => Frame == null ? new[] { 0, 0, 0, 0 } : new[] { Frame.Left, Frame.Top, Frame.Right, Frame.Bottom };
            RunningObjects.Register(ApplicationProgId, App);
            return App;
        }

        public static void Stop()
        {
            RunningObjects.Revoke(ApplicationProgId);
            if (Frame != null && !Frame.IsDisposed) Frame.Dispose();
            Frame = null;
            App = null;
        }

        /// <summary>The element with this id or name in the active scene.</summary>
        public static SceneElement Find(string idOrName)
        {
            if (idOrName == null) return null;
            var e = int.TryParse(idOrName, out int id) ? Doc.Find(id) : Doc.FindByName(idOrName);
            return e ?? throw new ArgumentException("No element '" + idOrName + "' in the scene.");
        }

        /// <summary>A drag-drop hook for a drop on an element (by id or name; null for empty
        /// space), at a point (global, metres; default: the centre of the hit face) on a face of
        /// its body (default: its top face), with the keys and mouse button the user holds.</summary>
        public static DragDropHook Hook(string onElement = null, bool shift = false, bool alt = false, bool right = false,
            double[] point = null, int face = 2)
        {
            var hook = new DragDropHook(Doc) { ShiftPressed = shift, AltPressed = alt, RightButtonDown = right };
            var e = Find(onElement);
            if (e == null) return hook;
            hook.HitElement = new Hit(e) { PersID = face };
            hook.HitElementType = EyeHitElementTypes.triElementHitTypeFace;
            var g = e.GlobalTransform();
            double[] p = point, n = { 0, 0, 1 };
            var body = e.GetBody(true);
            if (body != null)
            {
                ZMathPoint mp = null; ZMathVector mv = null;
                body.GetFaceMidInfo(face, ref mp, ref mv);
                double nx = mv.X, ny = mv.Y, nz = mv.Z;
                g.TransformVector(ref nx, ref ny, ref nz);
                n = new[] { nx, ny, nz };
                if (p == null)
                {
                    double x = mp.X, y = mp.Y, z = mp.Z;
                    g.TransformPoint(ref x, ref y, ref z);
                    p = new[] { x, y, z };
                }
            }
            if (p == null)
            {
                double x = 0, y = 0, z = 0;
                g.TransformPoint(ref x, ref y, ref z);
                p = new[] { x, y, z };
            }
            hook.HitPoint = p;
            hook.HitNormal = n;
            double lx = p[0], ly = p[1], lz = p[2];
            g.Inverse().TransformPoint(ref lx, ref ly, ref lz);
            hook.HitElement.PickPointX = lx * 1000; hook.HitElement.PickPointY = ly * 1000; hook.HitElement.PickPointZ = lz * 1000;
            return hook;
        }

        /// <summary>Makes an add-in class from its ProgId or {CLSID}, as the host's catalog does:
        /// the platform's lookup first, then the [ProgId]/[Guid] attributes of the loaded
        /// assemblies and of the assemblies in the exe's folder and AddinFolders.</summary>
        public static object CreateObject(string progIdOrClsid)
        {
            Type t = FindClass(progIdOrClsid);
            if (t == null) throw new TypeLoadException("No class registered as " + progIdOrClsid + ".");
            return Activator.CreateInstance(t);
        }

        public static Type FindClass(string progIdOrClsid)
        {
            string key = progIdOrClsid.Trim();
            bool isGuid = Guid.TryParse(key, out Guid clsid);
            try
            {
                var t = isGuid ? Type.GetTypeFromCLSID(clsid) : Type.GetTypeFromProgID(key);
                if (t != null && !t.IsCOMObject) return t;
            }
            catch (Exception) { }
            Type found = Search(AppDomain.CurrentDomain.GetAssemblies(), key, isGuid, clsid);
            if (found != null) return found;
            var folders = new[] { Path.GetDirectoryName(typeof(Host).Assembly.Location) }.Concat(AddinFolders);
            foreach (var dir in folders.Where(Directory.Exists))
                foreach (var file in Directory.GetFiles(dir, "*.dll", SearchOption.AllDirectories))
                {
                    Assembly a;
                    try { a = Assembly.LoadFrom(file); } catch (Exception) { continue; }
                    found = Search(new[] { a }, key, isGuid, clsid);
                    if (found != null) return found;
                }
            return null;
        }

        private static Type Search(IEnumerable<Assembly> assemblies, string key, bool isGuid, Guid clsid)
        {
            foreach (var a in assemblies)
            {
                if (a.IsDynamic) continue;
                Type[] types;
                try { types = a.GetTypes(); }
                catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(t => t != null).ToArray(); }
                catch (Exception) { continue; }
                foreach (var t in types)
                {
                    if (!t.IsClass || t.IsAbstract) continue;
                    if (isGuid)
                    {
                        var g = t.GetCustomAttribute<GuidAttribute>(false);
                        if (g != null && Guid.TryParse(g.Value, out Guid tg) && tg == clsid) return t;
                    }
                    else
                    {
                        var p = t.GetCustomAttribute<ProgIdAttribute>(false);
                        if (p != null && string.Equals(p.Value, key, StringComparison.OrdinalIgnoreCase)) return t;
                    }
                }
            }
            return null;
        }

        /// <summary>Calls a method of an add-in object by name (the host binds late, as COM does).</summary>
        public static object Call(object target, string method, params object[] args)
        {
            var m = target.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance)
                .FirstOrDefault(x => string.Equals(x.Name, method, StringComparison.OrdinalIgnoreCase) && x.GetParameters().Length == args.Length)
                ?? throw new MissingMethodException(target.GetType().FullName, method);
            try { return m.Invoke(target, args); }
            catch (TargetInvocationException ex) when (ex.InnerException != null)
            {
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
                throw;
            }
        }

        /// <summary>Drops a catalog item: the class made from its ProgId gets the hook.</summary>
        public static object Drop(string progId, string method, DragDropHook hook)
        {
            var obj = CreateObject(progId);
            Call(obj, method, hook);
            return obj;
        }

        /// <summary>The class a shape names in its add-on component (triClassID), made for the event.</summary>
        public static object ShapeClass(SceneElement e)
        {
            var addOn = e.Shape.Components(EyeShapeComponentTypes.triAddOn);
            if (addOn.Count == 0) throw new InvalidOperationException("Shape " + e + " names no class.");
            var id = Convert.ToString(addOn[1].Variable((int)EyeAddOnComponentVariables.triClassID).Value);
            if (string.IsNullOrEmpty(id)) throw new InvalidOperationException("Shape " + e + " names no class.");
            return CreateObject(id);
        }

        private static bool Handles(SceneElement e, EyeBehaviorComponentVariables ev)
        {
            var ui = e.Shape.Components(EyeShapeComponentTypes.triUIBehavior);
            if (ui.Count == 0) return true;
            var v = ui[1].Variable((int)ev).Value;
            return v == null || Convert.ToInt32(v) == (int)EyeEventActions.triExecuteAddOn;
        }

        /// <summary>Double-click on a shape: DblClick(shape, x, y) of the class the shape names.</summary>
        public static object DoubleClick(string element, long x = 0, long y = 0)
        {
            var e = Find(element);
            if (!Handles(e, EyeBehaviorComponentVariables.triDoubleClickEvent)) return null;
            var obj = ShapeClass(e);
            Call(obj, "DblClick", e.Shape, x, y);
            return obj;
        }

        /// <summary>A drop onto a shape: DropHook(shape, hook) of the class the shape names.</summary>
        public static object DropOnShape(string element, DragDropHook hook)
        {
            var e = Find(element);
            if (!Handles(e, EyeBehaviorComponentVariables.triDropEvent)) return null;
            var obj = ShapeClass(e);
            Call(obj, "DropHook", e.Shape, hook);
            return obj;
        }

        /// <summary>The shape was updated: PostUpdate(shape) of the class the shape names.</summary>
        public static object PostUpdate(string element)
        {
            var e = Find(element);
            if (!Handles(e, EyeBehaviorComponentVariables.triPostUpdateEvent)) return null;
            var obj = ShapeClass(e);
            Call(obj, "PostUpdate", e.Shape);
            return obj;
        }

        public static void Select(params string[] elements)
        {
            foreach (var n in elements) Doc.Selection.Add(Find(n));
        }

        public static void Save(string fileName) => SceneXml.Save(Doc, fileName);
    }
}
