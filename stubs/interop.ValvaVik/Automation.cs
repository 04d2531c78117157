// Stand-in for the CAD host's automation objects that the parts reach late-bound, through
// Object: the page, tree shapes, shapes, their components and variables, the selected-items
// collections and the drag-drop hook. Late binding calls members by name (without case), so
// these carry the names the code uses. Collections are 1-based, with a default Item and
// For Each. Members the code assigns with an argument (ParameterValue(id) = v) are properties
// returning an indexer, which the VB late binder indexes.
// Lengths here are millimetres, as the parts expect of the automation objects (positions,
// size-box values, hit and pick points); the API interfaces (IZ*) use metres.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using DordaTra;
using interop.ValvaVik;

namespace HostScene
{
    /// <summary>A 1-based collection with a default Item, Count and For Each.</summary>
    // the indexer makes Item the default member
    public class ItemList : IEnumerable
    {
        protected readonly List<object> items;
        public ItemList(IEnumerable<object> items) { this.items = items.ToList(); }
        public int Count => items.Count;
        public object this[int index] => items[index - 1];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>A value indexed by key, read and written: obj.Member(key) = value.</summary>
    public class Indexed
    {
        private readonly Func<object, object> get;
        private readonly Action<object, object> set;
        public Indexed(Func<object, object> get, Action<object, object> set) { this.get = get; this.set = set; }
        public object this[object key]
        {
            get => get(key);
            set { if (set == null) throw new MissingMemberException("The value is read-only."); set(key, value); }
        }
    }

    /// <summary>The document's page: its root tree shape, selection and update.</summary>
    public class Page
    {
        private readonly SceneDoc doc;
        internal Page(SceneDoc doc) { this.doc = doc; }

        public SceneDoc Doc => doc;
        public SceneApp application => doc.App;
        public TreeShape shape => doc.Root.TreeShape;
        public string name => doc.Name;
        public string fullname => doc.FilePath ?? doc.Name;
        public Pane ActivePane { get; } = new Pane();

        /// <summary>A snapshot of the selection: tree shapes or their instance shapes.</summary>
        public ItemList SelectedItems(EyeSelectedItemsTypes type) =>
            new ItemList(doc.Selection.Items.Select(e => type == EyeSelectedItemsTypes.triShape ? (object)e.Shape : e.TreeShape));
        public ItemList SelectedItems() => SelectedItems(EyeSelectedItemsTypes.triTreeShape);

        public void ClearSelectedItems() => doc.Selection.Clear();

        public void SelectItem(object item, EyeSelectActionType action)
        {
            var e = Shape.ElementOf(item);
            if (action == EyeSelectActionType.triSelectReplace) doc.Selection.Clear();
            if (e == null) return;
            if (action == EyeSelectActionType.triSelectRemove) doc.Selection.Remove(e); else doc.Selection.Add(e);
        }

        public int UpdateCount { get; private set; }
        public void update() { UpdateCount++; doc.Update(); }
        public void update(bool full) => update();
        public void updatedisplay() { UpdateCount++; }
        public void updatedisplay(bool full) => updatedisplay();
    }

    public class Pane
    {
        public PaneCamera Camera { get; } = new PaneCamera();
    }

    public class PaneCamera
    {
        public double FieldOfView { get; set; } = 0.5;
        public double Scale { get; set; } = 1.0;
    }

    /// <summary>A node of the scene tree; tsid is the element id (0 for the scene root).</summary>
    public class TreeShape
    {
        internal TreeShape(SceneElement element) { Element = element; }

        public SceneElement Element { get; }
        public int tsid => Element.Id;
        public Shape InstanceShape => Element.Shape;
        public string name { get => Element.Name; set => Element.Name = value; }
        public TreeShape parent => Element.Parent?.TreeShape;
        /// <summary>The child nodes: the elements of an assembly, the features of a part.</summary>
        public ItemList childshapes => new ItemList(Element.Children.Select(c => (object)c.TreeShape));
        public SceneApp application => Element.Doc?.App;
        public Page page => Element.Doc?.Page;
        public bool displayflag { get => !Element.Hidden; set => Element.Hidden = !value; }

        /// <summary>The tree shape of the element with this id, anywhere in the scene.</summary>
        public TreeShape LookupTreeShape(int id) => Element.Doc?.Find(id)?.TreeShape;

        public override string ToString() => "TreeShape " + Element;
    }

    /// <summary>The data of a shape's components, kept with its element (and in the scene file).</summary>
    public class ShapeData
    {
        public Dictionary<EyeShapeComponentTypes, List<Component>> Components { get; } = new Dictionary<EyeShapeComponentTypes, List<Component>>();
        public string SystemName { get; set; }
        /// <summary>The shape type the scene file gives (a multi-hole feature is a compound shape), or null.</summary>
        public EyeShapeTypes? Type { get; set; }
        // The stand-in's bodies measure in metres, as Parasolid bodies do (the hardware placement
        // scales Parasolid body positions by 1000 and ACIS ones by 10): shapes are Parasolid shapes.
        public int KernelType { get; set; } = (int)EyeShapeKernelTypes.triParasolid;

        public List<Component> Of(EyeShapeComponentTypes kind)
        {
            if (!Components.TryGetValue(kind, out var list)) Components[kind] = list = new List<Component>();
            return list;
        }

        public ShapeData Clone()
        {
            var c = new ShapeData { SystemName = SystemName, KernelType = KernelType, Type = Type };
            foreach (var kv in Components) c.Components[kv.Key] = kv.Value.Select(x => x.Clone()).ToList();
            return c;
        }
    }

    /// <summary>A scene shape (the instance shape of an element).</summary>
    public class Shape
    {
        internal Shape(SceneElement element) { Element = element; }

        public SceneElement Element { get; }
        private ShapeData Data => Element.ShapeData ?? (Element.ShapeData = new ShapeData());

        internal static SceneElement ElementOf(object o) =>
            o is SceneElement e ? e : o is Shape s ? s.Element : o is TreeShape t ? t.Element : null;

        public string Name { get => Element.Name; set => Element.Name = value; }
        public string SystemName { get => Data.SystemName ?? ("Shape" + Element.Id); set => Data.SystemName = value; }
        public string SystemID => Element.Id.ToString();
        public int kerneltype => Data.KernelType;
        public bool Suppressed { get => Element.Suppressed; set => Element.SetSuppressState(value); }
        public SceneApp application => Element.Doc?.App;
        public Page Page => Element.Doc?.Page;
        public TreeShape TreeShape => Element.TreeShape;
        public Shape Parent => Element.Parent?.Shape;

        public EyeShapeTypes Type
        {
            get
            {
                if (Element.ShapeData?.Type != null) return Element.ShapeData.Type.Value;
                if (Element.IsPart) return EyeShapeTypes.triCompoundShape;
                if (Element.ElementType == eZElementType.Z_ELEMENT_FEATURE) return EyeShapeTypes.triExtrudeShape;
                if (Element.ElementType == eZElementType.Z_ELEMENT_WIRE || Element.ElementType == eZElementType.Z_ELEMENT_WIRE_PART) return EyeShapeTypes.triProfileShape;
                return EyeShapeTypes.triGroupShape;
            }
        }

        /// <summary>The components of one kind. Position and size-box always have one, group shapes (the scene's included) their group,
        /// swept features (extrude, turn, sweep) their profile and sweep.</summary>
        public ComponentList Components(EyeShapeComponentTypes kind)
        {
            var list = Data.Of(kind);
            if (list.Count == 0 && (kind == EyeShapeComponentTypes.triPosition || kind == EyeShapeComponentTypes.triSizeBox
                || kind == EyeShapeComponentTypes.triHistory || kind == EyeShapeComponentTypes.triShapeFinish
                || kind == EyeShapeComponentTypes.triGroup && Type == EyeShapeTypes.triGroupShape
                || (kind == EyeShapeComponentTypes.triProfile || kind == EyeShapeComponentTypes.triSweep) && IsSweptFeature))
                list.Add(new Component(kind));
            foreach (var c in list) c.Owner = this;
            return new ComponentList(this, kind, list);
        }

        internal bool IsSweptFeature => Element.ElementType == eZElementType.Z_ELEMENT_FEATURE
            && (Type == EyeShapeTypes.triExtrudeShape || Type == EyeShapeTypes.triTurnShape || Type == EyeShapeTypes.triGeneralSweepShape);

        public int UpdateCount { get; private set; }
        public void Update() { UpdateCount++; if (Element.Doc != null) Element.Doc.Modified = true; }
        public void MarkGraphicsDirty() { UpdateCount++; }

        /// <summary>Moves the shape by (x, y, z) millimetres in its parent's frame.</summary>
        public void shift(double x, double y, double z, bool local = false)
        {
            var m = Element.Position;
            m[0, 3] += x / 1000; m[1, 3] += y / 1000; m[2, 3] += z / 1000;
            Element.SetPositionTransform(m);
        }

        /// <summary>Rotates the shape about a parent axis (1 x, 2 y, 3 z) through its origin, by radians.</summary>
        public void Rotate(int axis, double radians)
        {
            var r = RotationMatrix(axis, radians * 180 / Math.PI);
            var m = Element.Position.Copy();
            double tx = m[0, 3], ty = m[1, 3], tz = m[2, 3];
            m.SetTranslation(0, 0, 0);
            m.MultiplyBy(r);
            m.SetTranslation(tx, ty, tz);
            Element.SetPositionTransform(m);
        }

        /// <summary>Mirrors the shape across the plane normal to a local axis (1 x, 2 y, 3 z).</summary>
        public void mirror(int axis)
        {
            var m = Element.Position.Copy();
            for (int r = 0; r < 3; r++) m[r, axis - 1] = -m[r, axis - 1];
            Element.SetPositionTransform(m);
            var pos = Components(EyeShapeComponentTypes.triPosition)[1];
            pos.Variable((int)EyePositionAndAnchorComponentVariables.triMirror).Value = !(Convert.ToBoolean(pos.Variable((int)EyePositionAndAnchorComponentVariables.triMirror).Value ?? false));
        }

        public Shape Copy(int mode = 0) => ((SceneElement)Element.CreateCopies(1, null)[0]).Shape;
        public ItemList Links(bool includeSelf = true) =>
            new ItemList((Element.LinkGroup ?? new List<SceneElement> { Element }).Where(e => includeSelf || e != Element).Select(e => (object)e.Shape));

        /// <summary>The normal of the shape's top face (+Z of its frame) in its parent's frame (a
        /// feature's in its part, or in the feature holding it).</summary>
        public void getnormal(ref double x, ref double y, ref double z)
        {
            double nx = 0, ny = 0, nz = 1;
            Element.Position.TransformVector(ref nx, ref ny, ref nz);
            x = nx; y = ny; z = nz;
        }

        internal static ZMathMatrix RotationMatrix(int axis, double degrees)
        {
            double a = degrees * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            var m = new ZMathMatrix();
            int i = axis % 3, j = (axis + 1) % 3; // axis 1 (x): rotate y,z; 2 (y): z,x; 3 (z): x,y
            m[i, i] = c; m[i, j] = -s; m[j, i] = s; m[j, j] = c;
            return m;
        }

        public override string ToString() => "Shape " + Element;
    }

    // the indexer makes Item the default member
    public class ComponentList : IEnumerable
    {
        private readonly Shape shape;
        private readonly EyeShapeComponentTypes kind;
        private readonly List<Component> list;
        internal ComponentList(Shape shape, EyeShapeComponentTypes kind, List<Component> list) { this.shape = shape; this.kind = kind; this.list = list; }

        public int Count => list.Count;
        public Component this[int index] => list[index - 1];
        public Component Add()
        {
            var c = new Component(kind) { Owner = shape };
            list.Add(c);
            if (shape.Element.Doc != null) shape.Element.Doc.Modified = true;
            return c;
        }
        public void remove(object component) { list.Remove(component as Component); }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    /// <summary>One value of a component: Variable(kind, index). Its record is made when first written.</summary>
    public class VariableSlot
    {
        private readonly Func<object> get;
        private readonly Action<object> set;
        private readonly Func<bool, Component.Var> store;
        internal VariableSlot(Func<bool, Component.Var> store, Func<object> get = null, Action<object> set = null) { this.store = store; this.get = get; this.set = set; }
        public object Value
        {
            get => get != null ? get() : store(false)?.Value;
            set { if (set != null) set(value); else store(true).Value = value; }
        }
        public bool Lock { get => store(false)?.Lock ?? false; set => store(true).Lock = value; }
        public string Expression { get => store(false)?.Expression; set => store(true).Expression = value; }
    }

    /// <summary>A shape component: variables, parameters, sub-shapes, surface finish. Position
    /// and size-box variables read and write the element's transform and box.</summary>
    public class Component
    {
        public class Var { public object Value; public bool Lock; public string Expression; }
        public class Param { public int Id; public string Name; public double Value; public string Expression = ""; public string Notes = ""; public int Type; }

        public Component(EyeShapeComponentTypes kind) { Kind = kind; }

        public EyeShapeComponentTypes Kind { get; }
        internal Shape Owner { get; set; }
        public Dictionary<(int kind, int index), Var> Variables { get; } = new Dictionary<(int, int), Var>();
        public List<Param> Parameters { get; } = new List<Param>();
        public SurfaceFinish SurfaceFinish { get; } = new SurfaceFinish();

        public Component Clone()
        {
            var c = new Component(Kind);
            foreach (var kv in Variables) c.Variables[kv.Key] = new Var { Value = kv.Value.Value, Lock = kv.Value.Lock, Expression = kv.Value.Expression };
            c.Parameters.AddRange(Parameters.Select(p => new Param { Id = p.Id, Name = p.Name, Value = p.Value, Expression = p.Expression, Notes = p.Notes, Type = p.Type }));
            c.SurfaceFinish.Transparency = SurfaceFinish.Transparency;
            c.SurfaceFinish.Texture = SurfaceFinish.Texture;
            foreach (var kv in SurfaceFinish.FaceTextures) c.SurfaceFinish.FaceTextures[kv.Key] = kv.Value;
            return c;
        }

        private Var Store(int kind, int index)
        {
            if (!Variables.TryGetValue((kind, index), out var v)) Variables[(kind, index)] = v = new Var();
            return v;
        }

        public VariableSlot Variable(object kind, int index = 0)
        {
            int k = Convert.ToInt32(kind);
            Func<bool, Var> store = create => create ? Store(k, index) : (Variables.TryGetValue((k, index), out var v) ? v : null);
            var e = Owner?.Element;
            if (e != null && Kind == EyeShapeComponentTypes.triPosition && k >= 1 && k <= 7)
                return new VariableSlot(store, () => PositionValue(e, k), v => SetPositionValue(e, k, Convert.ToDouble(v)));
            if (e != null && Kind == EyeShapeComponentTypes.triSizeBox && k >= 1 && k <= 3 && e.Size != null)
                return new VariableSlot(store, () => e.Size[k - 1] * 1000, v => { e.Size[k - 1] = Convert.ToDouble(v) / 1000; if (e.Doc != null) e.Doc.Modified = true; });
            // A sweep's operation is the feature's; its distance is the depth of the feature's box (along the profile's normal).
            if (e != null && Kind == EyeShapeComponentTypes.triSweep && k == (int)EyeSolidComponentVariables.triOperationType)
                return new VariableSlot(store, () => (int)e.Operation, v => e.Operation = (eZOperationType)Convert.ToInt32(v));
            if (e != null && Kind == EyeShapeComponentTypes.triSweep && k == (int)EyeSolidComponentVariables.triExtrudeDistUp && e.Size != null)
                return new VariableSlot(store, () => e.Size[2] * 1000, v => { e.Size[2] = Convert.ToDouble(v) / 1000; if (e.Doc != null) e.Doc.Modified = true; });
            return new VariableSlot(store);
        }

        private object PositionValue(SceneElement e, int k)
        {
            if (k <= 3) return e.Position[k - 1, 3] * 1000;
            return Rotation(e)[k - 4];
        }

        /// <summary>The rotation (axis x, y, z and angle in degrees): the values last set, while
        /// they still give the element's rotation, else those read off its transform.</summary>
        private double[] Rotation(SceneElement e)
        {
            var stored = Enumerable.Range(4, 4).Select(k => Variables.TryGetValue((k, 0), out var v) ? v.Value : null).ToArray();
            if (stored.All(v => v != null))
            {
                var r = stored.Select(Convert.ToDouble).ToArray();
                var m = AxisAngleMatrix(r[0], r[1], r[2], r[3]);
                bool same = true;
                for (int i = 0; i < 3; i++) for (int j = 0; j < 3; j++) same &= Math.Abs(m[i, j] - e.Position[i, j]) < 1e-9;
                if (same) return r;
            }
            MatrixAxisAngle(e.Position, out double x, out double y, out double z, out double a);
            return new[] { x, y, z, a };
        }

        private void SetPositionValue(SceneElement e, int k, double v)
        {
            var m = e.Position.Copy();
            if (k <= 3) m[k - 1, 3] = v / 1000;
            else
            {
                var r = Rotation(e);
                r[k - 4] = v;
                for (int i = 0; i < 4; i++) Store(4 + i, 0).Value = r[i];
                var rm = AxisAngleMatrix(r[0], r[1], r[2], r[3]);
                for (int i = 0; i < 3; i++) for (int j = 0; j < 3; j++) m[i, j] = rm[i, j];
            }
            e.SetPositionTransform(m);
        }

        /// <summary>Axis (unit) and angle (degrees) of a matrix's rotation part.</summary>
        public static void MatrixAxisAngle(ZMathMatrix m, out double x, out double y, out double z, out double angle)
        {
            double cos = Math.Max(-1, Math.Min(1, (m[0, 0] + m[1, 1] + m[2, 2] - 1) / 2));
            double a = Math.Acos(cos);
            x = m[2, 1] - m[1, 2]; y = m[0, 2] - m[2, 0]; z = m[1, 0] - m[0, 1];
            double len = Math.Sqrt(x * x + y * y + z * z);
            if (a < 1e-9) { x = 0; y = 0; z = 1; angle = 0; return; }
            if (len < 1e-9)
            {
                // 180 degrees: the axis from the diagonal
                x = Math.Sqrt(Math.Max(0, (m[0, 0] + 1) / 2)); y = Math.Sqrt(Math.Max(0, (m[1, 1] + 1) / 2)); z = Math.Sqrt(Math.Max(0, (m[2, 2] + 1) / 2));
                if (m[0, 1] < 0) y = -y;
                if (m[0, 2] < 0) z = -z;
                if (x == 0 && m[1, 2] < 0) z = -z;
                len = Math.Sqrt(x * x + y * y + z * z);
            }
            x /= len; y /= len; z /= len;
            angle = a * 180 / Math.PI;
        }

        public static ZMathMatrix AxisAngleMatrix(double x, double y, double z, double degrees)
        {
            double len = Math.Sqrt(x * x + y * y + z * z);
            var m = new ZMathMatrix();
            if (len < 1e-15) return m;
            x /= len; y /= len; z /= len;
            double a = degrees * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a), t = 1 - c;
            m[0, 0] = t * x * x + c; m[0, 1] = t * x * y - s * z; m[0, 2] = t * x * z + s * y;
            m[1, 0] = t * x * y + s * z; m[1, 1] = t * y * y + c; m[1, 2] = t * y * z - s * x;
            m[2, 0] = t * x * z - s * y; m[2, 1] = t * y * z + s * x; m[2, 2] = t * z * z + c;
            return m;
        }

        // ---- history / group: sub-shapes ----
        /// <summary>The shapes of a group (the element's children) or history (its features). A
        /// part's history starts with its base body: its first feature when that adds material (a
        /// base block the scene gives), else a feature standing for the part's own box.</summary>
        public ShapeCollection Shapes => new ShapeCollection(SubShapes());
        private IEnumerable<Shape> SubShapes()
        {
            var e = Owner?.Element;
            if (e == null) return Enumerable.Empty<Shape>();
            if (Kind != EyeShapeComponentTypes.triHistory) return e.Children.Select(c => c.Shape);
            var kids = e.Children.Where(c => c.ElementType == eZElementType.Z_ELEMENT_FEATURE).ToList();
            var first = kids.FirstOrDefault();
            if (e.IsPart && (first == null || first.Operation != eZOperationType.Z_ADD || first.Children.Count > 0))
                kids.Insert(0, Bodies.GetValue(e, p => new SceneElement(eZElementType.Z_ELEMENT_FEATURE, p.Name) { Parent = p, Doc = p.Doc, Size = p.Size }));
            return kids.Select(c => c.Shape);
        }
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<SceneElement, SceneElement> Bodies =
            new System.Runtime.CompilerServices.ConditionalWeakTable<SceneElement, SceneElement>();

        // ---- parameters ----
        public int NumberOfParameters => Parameters.Count;
        /// <summary>The id of the parameter at a 1-based position.</summary>
        public int GetParameterAt(int index) => Parameters[index - 1].Id;
        public bool HasParameter(object id) => FindParam(id) != null;
        public int CreateNewParameter(EyeParameterTypes type, string name, object value)
        {
            int id = Parameters.Count == 0 ? 1 : Parameters.Max(p => p.Id) + 1;
            Parameters.Add(new Param { Id = id, Name = name, Value = Convert.ToDouble(value), Type = (int)type });
            return id;
        }
        private Param FindParam(object key)
        {
            if (key is string s && !int.TryParse(s, out _)) return Parameters.FirstOrDefault(p => string.Equals(p.Name, s, StringComparison.OrdinalIgnoreCase));
            int id = Convert.ToInt32(key);
            return Parameters.FirstOrDefault(p => p.Id == id);
        }
        private Param Need(object key) => FindParam(key) ?? throw new ArgumentException("No parameter " + key);
        public Indexed ParameterValue => new Indexed(k => Need(k).Value, (k, v) => Need(k).Value = Convert.ToDouble(v));
        public Indexed ParameterExpression => new Indexed(k => Need(k).Expression, (k, v) => Need(k).Expression = Convert.ToString(v));
        public Indexed ParameterNotes => new Indexed(k => Need(k).Notes, (k, v) => Need(k).Notes = Convert.ToString(v));
        public Indexed ParameterName => new Indexed(k => Need(k).Name, (k, v) => Need(k).Name = Convert.ToString(v));

        // ---- profile and path ----
        public ProfileObject Profile => new ProfileObject(Owner?.Element);
        /// <summary>Construction kind of a path or profile (EyeScalarBTypes; 0 = real geometry).</summary>
        public int Construction { get; set; }
        public ItemList Curves => new ItemList(Enumerable.Empty<object>());
    }

    public class SurfaceFinish
    {
        public int Transparency { get; set; }
        /// <summary>The texture (an image file) shown on the whole part; "" for none.</summary>
        public string Texture { get; set; } = "";
        /// <summary>Textures shown on single faces of the part's box body (face id, see ZBody), over the part's.</summary>
        public Dictionary<int, string> FaceTextures { get; } = new Dictionary<int, string>();
    }

    /// <summary>The profile of a shape's profile component: the cross-section of its element's
    /// box, in the element's frame; it is also reached as a shape (Components, Profile).</summary>
    public class ProfileObject : IZProfile
    {
        private readonly SceneElement e;
        private readonly BoxProfile box;
        internal ProfileObject(SceneElement e) { this.e = e; box = new BoxProfile(e?.Size ?? new double[3]); }

        /// <summary>The profile plane's normal in the element's own frame (its +Z), like the
        /// profile's curves and axes.</summary>
        public void GetNormal(ref double x, ref double y, ref double z)
        {
            x = 0; y = 0; z = 1;
        }

        public ComponentList Components(EyeShapeComponentTypes kind) => e.Shape.Components(kind);
        public ProfileObject Profile => this;
        public int Construction => 0;

        public object GetCurveIds() => box.GetCurveIds();
        public eZCurve2DType GetCurveType(int curveId) => box.GetCurveType(curveId);
        public void EvaluateCurve(int curveId, double param, ref object point, ref object vectors) => box.EvaluateCurve(curveId, param, ref point, ref vectors);
        public void GetProfileXYAxes(ref object xAxis, ref object yAxis, ref object normal) => box.GetProfileXYAxes(ref xAxis, ref yAxis, ref normal);
        public void GetLineData(int curveId, ref object start, ref object end) => box.GetLineData(curveId, ref start, ref end);
        public void GetCircleData(int curveId, ref object center, ref object radius) => box.GetCircleData(curveId, ref center, ref radius);
        public void GetArcData(int curveId, ref object center, ref object radius, ref object startAngle, ref object arcAngle) =>
            box.GetArcData(curveId, ref center, ref radius, ref startAngle, ref arcAngle);
    }

    /// <summary>Shapes of a group: Item(i), (i), Count, For Each; (EyeShapeTypes) gives those of
    /// one type; remove(shape) deletes the shape from the scene.</summary>
    public class ShapeCollection : IEnumerable
    {
        private readonly List<Shape> shapes;
        internal ShapeCollection(IEnumerable<Shape> shapes) { this.shapes = shapes.ToList(); }
        public int Count => shapes.Count;
        public object this[object key] =>
            key is EyeShapeTypes t ? new ShapeCollection(shapes.Where(s => s.Type == t)) : (object)shapes[Convert.ToInt32(key) - 1];
        public void remove(object shape)
        {
            var s = shape as Shape ?? (shape as TreeShape)?.InstanceShape;
            if (s == null) return;
            shapes.Remove(s);
            s.Element.Remove();
        }
        public IEnumerator GetEnumerator() => shapes.GetEnumerator();
    }

    /// <summary>What the host hands a catalog item's class when it is dropped (the drag-drop hook).</summary>
    public class DragDropHook
    {
        public DragDropHook(SceneDoc doc) { Doc = doc; }

        public SceneDoc Doc { get; }
        public SceneApp application => Doc.App;
        public Page Page => Doc.Page;
        public Hit HitElement { get; set; }
        public EyeHitElementTypes HitElementType { get; set; } = EyeHitElementTypes.triElementHitTypeNone;
        /// <summary>Hit point and face normal, global, in metres and unit length.</summary>
        public double[] HitPoint { get; set; } = new double[3];
        public double[] HitNormal { get; set; } = { 0, 0, 1 };

        /// <summary>The hit point (mm) in the frame of level i of the shape path: 0 global,
        /// 1 the top element, ShapePath.Count the hit element.</summary>
        public Indexed HitPointX => new Indexed(i => Local(i, HitPoint, true)[0], null);
        public Indexed HitPointY => new Indexed(i => Local(i, HitPoint, true)[1], null);
        public Indexed HitPointZ => new Indexed(i => Local(i, HitPoint, true)[2], null);
        /// <summary>The face normal in the frame of level i of the shape path.</summary>
        public Indexed HitNormalX => new Indexed(i => Local(i, HitNormal, false)[0], null);
        public Indexed HitNormalY => new Indexed(i => Local(i, HitNormal, false)[1], null);
        public Indexed HitNormalZ => new Indexed(i => Local(i, HitNormal, false)[2], null);

        private double[] Local(object level, double[] v, bool point)
        {
            var path = HitElement?.Element == null ? new List<SceneElement>() : PathTo(HitElement.Element).ToList();
            int i = Math.Max(0, Math.Min(Convert.ToInt32(level), path.Count));
            double x = v[0], y = v[1], z = v[2];
            if (i > 0)
            {
                var inv = path[i - 1].GlobalTransform().Inverse();
                if (point) inv.TransformPoint(ref x, ref y, ref z); else inv.TransformVector(ref x, ref y, ref z);
            }
            return point ? new[] { x * 1000, y * 1000, z * 1000 } : new[] { x, y, z };
        }

        public ItemList ShapePath => new ItemList(HitElement?.Element == null ? Enumerable.Empty<object>()
            : PathTo(HitElement.Element).Select(e => (object)e.TreeShape));
        public bool RightButtonDown { get; set; }
        public bool ShiftPressed { get; set; }
        public bool AltPressed { get; set; }

        private static IEnumerable<SceneElement> PathTo(SceneElement e)
        {
            var path = new List<SceneElement>();
            for (var x = e; x != null && x.Parent != null; x = x.Parent) path.Insert(0, x);
            return path;
        }
    }

    /// <summary>The element a drop hit: its part, the picked point (mm, in the hit element's
    /// frame, where its body lies) and the persistent id of the hit face.</summary>
    public class Hit
    {
        public Hit(SceneElement element) { Element = element; }
        public SceneElement Element { get; }
        public double PickPointX { get; set; }
        public double PickPointY { get; set; }
        public double PickPointZ { get; set; }
        /// <summary>Persistent id of the hit face or edge of the body.</summary>
        public int PersID { get; set; }
        /// <summary>The hit part (or its nearest part ancestor): its tree shape with True, its
        /// instance shape with False.</summary>
        public object Part(bool treeShape = true)
        {
            var e = Element;
            while (e != null && !e.IsPart) e = e.Parent;
            e = e ?? Element;
            return e == null ? null : treeShape ? (object)e.TreeShape : e.Shape;
        }
    }
}
