// Stand-in for the CAD host's scene elements: one object per element implements every API
// interface the parts cast an element to (IZElement, IZPart, IZAssembly, IZSceneElement,
// IZConnectorMgr, IZSheetMetalPart, IZPartFeatureMgr, IZFeature, IZSizeBox, IZSweepFeature,
// IZPattern, IZWire). Parts carry a box body (ZBody) given by its size in the part's own frame.
using System;
using System.Collections.Generic;
using System.Linq;
using interop.ValvaVik;

namespace HostScene
{
    public class SceneElement : IZElement, IZAssembly, IZPart, IZSceneElement, IZConnectorMgr, IZSheetMetalPart,
        IZPartFeatureMgr, IZFeature, IZSizeBox, IZSweepFeature, IZPattern, IZWire
    {
        private int childCursor = -1;
        private Shape shape;
        private TreeShape treeShape;

        public SceneElement(eZElementType type, string name)
        {
            ElementType = type;
            Name = name;
        }

        public SceneDoc Doc { get; internal set; }
        public SceneElement Parent { get; internal set; }
        public List<SceneElement> Children { get; private set; } = new List<SceneElement>();
        public eZElementType ElementType { get; set; }
        /// <summary>Position of the element in its parent's frame.</summary>
        public ZMathMatrix Position { get; set; } = new ZMathMatrix();
        /// <summary>Box size (x, y, z) in metres in the element's own frame, from its origin; parts only.</summary>
        public double[] Size { get; set; }
        public bool Suppressed { get; set; }
        public bool Hidden { get; set; }
        public SceneAttributeMgr Attributes { get; private set; } = new SceneAttributeMgr();
        public SceneCustomPropMgr CustomProperties { get; private set; } = new SceneCustomPropMgr();
        public List<ZMathMatrix> Connectors { get; private set; } = new List<ZMathMatrix>();
        /// <summary>Elements linked with this one (itself included), or null.</summary>
        public List<SceneElement> LinkGroup { get; set; }
        public eZFeatureType FeatureType { get; set; }
        public eZOperationType Operation { get; set; }
        public bool Folded { get; set; } = true;
        public Dictionary<eZPatternParamType, double> PatternParams { get; private set; } = new Dictionary<eZPatternParamType, double>();
        public List<double[]> WireLines { get; private set; } = new List<double[]>();
        /// <summary>The file the element came from (external file) or was saved to.</summary>
        public string ExternalFile { get; set; }

        public Shape Shape => shape ?? (shape = new Shape(this));
        public TreeShape TreeShape => treeShape ?? (treeShape = new TreeShape(this));

        public bool IsPart => ElementType == eZElementType.Z_ELEMENT_PART || ElementType == eZElementType.Z_ELEMENT_SHEETMETAL_PART
                              || ElementType == eZElementType.Z_ELEMENT_FACET_PART || ElementType == eZElementType.Z_ELEMENT_PROFILE_PART;

        public IEnumerable<SceneElement> Descendants()
        {
            foreach (var c in Children)
            {
                yield return c;
                foreach (var d in c.Descendants()) yield return d;
            }
        }

        public ZMathMatrix GlobalTransform()
        {
            var m = Position.Copy();
            for (var p = Parent; p != null; p = p.Parent) m.MultiplyBy(p.Position);
            return m;
        }

        private void Touch() { if (Doc != null) Doc.Modified = true; }

        // ---- IZElement ----
        public int Id { get; set; }
        public string Name { get; set; }
        public eZElementType Type => ElementType;
        public IZBaseApp Application => Doc?.App;
        public IZSceneDoc OwningDoc => Doc;
        public IZAttributeMgr AttributeMgr => Attributes;
        public IZElement GetParent() => Parent;
        public IZElement GetFirstChild() { childCursor = 0; return Children.Count > 0 ? Children[0] : null; }
        public IZElement GetNextChild()
        {
            if (childCursor < 0) return null;
            childCursor++;
            return childCursor < Children.Count ? Children[childCursor] : null;
        }
        public object[] GetChildren() => Children.Cast<object>().ToArray();
        public int GetChildrenCount() => Children.Count;
        public ZArray GetChildrenZArray() => new ZArray(Children);
        public bool GetStateStatus(eZElementState state)
        {
            switch (state)
            {
                case eZElementState.Z_SUPPRESSED: return Suppressed;
                case eZElementState.Z_HIDDEN: return Hidden;
                case eZElementState.Z_NOFACE: return IsPart && Size == null;
                case eZElementState.Z_INVALID: return false;
                default: return !Suppressed;
            }
        }
        public void SetSuppressState(bool suppressed) { Suppressed = suppressed; Touch(); }
        public void SetDirtyFlag(eZDirtyFlag flag) { Touch(); }
        public void Remove()
        {
            if (Parent == null) return;
            Parent.Children.Remove(this);
            Doc?.Unregister(this);
            LinkGroup?.Remove(this);
            Touch();
            Parent = null;
        }
        public IZCustomPropMgr CustomPropMgr(bool create = true) => CustomProperties;
        public IZCustomPropMgr get_CustomPropMgr(bool create) => CustomProperties;
        public IZCustomPropMgr CustomProps(bool create = true) => CustomProperties;
        public IZCustomPropMgr GetCustomPropMgr(bool create = true) => CustomProperties;
        public IZCustomPropMgr this[bool create] => CustomProperties;

        // ---- IZAssembly / IZPart (BOM) ----
        public string BOMPartNumber { get; set; } = "";
        public string BOMDescription { get; set; } = "";
        public bool IncludedInBOM { get; set; } = true;
        public bool IsHidden { get => Hidden; set { Hidden = value; Touch(); } }
        public bool UseUserSetBOMQuantity { get; set; }
        public int UserSetBOMQuantity { get; set; } = 1;
        public bool ExpandInBOM { get; set; } = true;
        public bool ShowAsPartInBOM { get; set; }
        public void SetExpansionStateInBOM(bool expand, bool showAsPart) { ExpandInBOM = expand; ShowAsPartInBOM = showAsPart; }
        public bool GetExpansionStateInBOM(out bool showAsPart) { showAsPart = ShowAsPartInBOM; return ExpandInBOM; }

        public void AddChild(IZElement child)
        {
            var c = (SceneElement)child;
            var g = c.GlobalTransform();
            c.Parent?.Children.Remove(c);
            c.Parent = this;
            Children.Add(c);
            // keeps the child where it was in the scene
            var inv = GlobalTransform().Inverse();
            g.MultiplyBy(inv);
            c.Position = g;
            Doc?.Register(c);
            Touch();
        }

        public IZElement AddChildFromExternalFile(string fileName, bool asLink)
        {
            var e = SceneXml.LoadElement(fileName);
            e.ExternalFile = fileName;
            e.Parent = this;
            Children.Add(e);
            Doc?.Register(e);
            Touch();
            return e;
        }

        public void SaveAs(string fileName, bool saveCopy)
        {
            SceneXml.SaveElement(this, fileName);
            if (!saveCopy) ExternalFile = fileName;
        }

        public void Export(string fileName, eZModelType type) => SceneExport.Export(this, fileName, type, Doc?.App);

        public object GetBoundingBox(bool global)
        {
            double[] bb = null;
            foreach (var p in new[] { this }.Concat(Descendants()).Where(x => x.IsPart && x.Size != null && !x.Suppressed))
            {
                var m = global ? p.GlobalTransform() : RelativeTransform(p);
                foreach (var c in ZBody.Corners(p.Size))
                {
                    double x = c[0], y = c[1], z = c[2];
                    m.TransformPoint(ref x, ref y, ref z);
                    if (bb == null) bb = new[] { x, y, z, x, y, z };
                    bb[0] = Math.Min(bb[0], x); bb[1] = Math.Min(bb[1], y); bb[2] = Math.Min(bb[2], z);
                    bb[3] = Math.Max(bb[3], x); bb[4] = Math.Max(bb[4], y); bb[5] = Math.Max(bb[5], z);
                }
            }
            return bb ?? new double[6];
        }

        private ZMathMatrix RelativeTransform(SceneElement descendant)
        {
            var m = new ZMathMatrix();
            for (var e = descendant; e != null && e != this; e = e.Parent) m.MultiplyBy(e.Position);
            return m;
        }

        public ZBody GetBody(bool create) => IsPart && Size != null ? new ZBody(this) : null;

        // ---- IZSheetMetalPart ----
        public bool IsFolded => Folded;

        // ---- IZPartFeatureMgr ----
        public object[] GetFeatures() => Children.Where(c => c.ElementType == eZElementType.Z_ELEMENT_FEATURE).Cast<object>().ToArray();
        public int GetFeaturesCount() => Children.Count(c => c.ElementType == eZElementType.Z_ELEMENT_FEATURE);

        // ---- IZFeature ----
        eZFeatureType IZFeature.Type => FeatureType;
        public eZOperationType OperationType => Operation;

        // ---- IZSizeBox ----
        public double Length => Size?[0] ?? 0;
        public double Width => Size?[1] ?? 0;
        public double Height => Size?[2] ?? 0;

        // ---- IZSweepFeature ----
        public IZProfile CrossSection => new BoxProfile(Size ?? new double[3]);

        // ---- IZPattern ----
        public object GetNumber(eZPatternParamType type) => PatternParams.TryGetValue(type, out var v) ? (object)(int)v : 0;
        public object GetDistance(eZPatternParamType type) => PatternParams.TryGetValue(type, out var v) ? v : 0.0;
        public void SetNumber(eZPatternParamType type, int number) { PatternParams[type] = number; Touch(); }
        public void SetDistance(eZPatternParamType type, double distance) { PatternParams[type] = distance; Touch(); }
        public IZArray MasterShapesZArray => new ZArray(Children.Where(c => !c.IsPatternSlave));
        public object GetSlavesForGivenMasterZArray(IZElement master) =>
            new ZArray(Children.Where(c => c.IsPatternSlave && c.PatternMaster == master));
        public bool IsPatternSlave => PatternMaster != null;
        public SceneElement PatternMaster { get; set; }

        // ---- IZWire ----
        public void CreateLine(object start, object end, int index)
        {
            var a = ZMathMatrix.ToDoubles(start);
            var b = ZMathMatrix.ToDoubles(end);
            WireLines.Add(new[] { a[0], a[1], a[2], b[0], b[1], b[2] });
            Touch();
        }

        // ---- IZSceneElement ----
        /// <summary>A deep copy of this element (new ids), under the same parent.</summary>
        public SceneElement Clone()
        {
            var c = (SceneElement)MemberwiseClone();
            c.Id = 0; c.shape = null; c.treeShape = null; c.LinkGroup = null; c.childCursor = -1;
            c.Position = Position.Copy();
            c.Size = Size == null ? null : (double[])Size.Clone();
            c.Attributes = new SceneAttributeMgr();
            foreach (var set in Attributes.Sets)
            {
                var n = (SceneAttributeSet)c.Attributes.CreateAttributeSet(set.Name);
                foreach (var a in set.Attributes) n.Add(a.Name, a.AttributeValue);
            }
            c.CustomProperties = new SceneCustomPropMgr();
            c.CustomProperties.Props.AddRange(CustomProperties.Props);
            c.Connectors = Connectors.Select(x => x.Copy()).ToList();
            c.PatternParams = new Dictionary<eZPatternParamType, double>(PatternParams);
            c.WireLines = WireLines.Select(x => (double[])x.Clone()).ToList();
            c.ShapeData = ShapeData?.Clone();
            c.Children = new List<SceneElement>();
            foreach (var k in Children)
            {
                var kc = k.Clone();
                kc.Parent = c;
                c.Children.Add(kc);
            }
            return c;
        }

        /// <summary>The automation data of this element's shape (components), kept with the element.</summary>
        public ShapeData ShapeData { get; set; }

        private object[] MakeCopies(int count, object matrix, bool link)
        {
            if (Parent == null) throw new InvalidOperationException("The element is not in a scene.");
            var result = new List<object>();
            if (link && LinkGroup == null) LinkGroup = new List<SceneElement> { this };
            for (int i = 0; i < count; i++)
            {
                var c = Clone();
                if (matrix != null) c.Position = ZMathMatrix.FromObject(matrix);
                c.Parent = Parent;
                Parent.Children.Add(c);
                Doc?.Register(c);
                if (link) { c.LinkGroup = LinkGroup; LinkGroup.Add(c); }
                result.Add(c);
            }
            Touch();
            return result.ToArray();
        }

        public object[] CreateCopies(int count, object matrix) => MakeCopies(count, matrix, false);
        public object[] CreateLinks(int count, object matrix) => MakeCopies(count, matrix, true);
        public void Unlink()
        {
            if (LinkGroup == null) return;
            LinkGroup.Remove(this);
            if (LinkGroup.Count == 1) LinkGroup[0].LinkGroup = null;
            LinkGroup = null;
        }
        public int GetInternallyLinkedElementsCount() => LinkGroup?.Count ?? 0;
        public object GetInternallyLinkedElements() => (LinkGroup ?? new List<SceneElement>()).Cast<object>().ToArray();
        public ZMathMatrix GetPositionTransform() => Position.Copy();
        public void SetPositionTransform(object matrix) { Position = ZMathMatrix.FromObject(matrix); Touch(); }
        public ZMathMatrix GetTransformToParent() => Position.Copy();
        public ZMathMatrix GetTransformToGlobal() => GlobalTransform();

        // ---- IZConnectorMgr ----
        public int GetConnectorsCount() => Connectors.Count;
        public void RemoveConnectorByIndex(int index) { Connectors.RemoveAt(index); Touch(); }
        public IZMathMatrix GetConnectorTransformByIndex(int index) => Connectors[index].Copy();

        public override string ToString() => Name + " (" + Id + ")";
    }

    /// <summary>The rectangle cross-section of a box (x by y), as a profile of four lines.</summary>
    public class BoxProfile : IZProfile
    {
        private readonly double[][] pts;
        public BoxProfile(double[] size)
        {
            pts = new[] { new[] { 0.0, 0.0 }, new[] { size[0], 0.0 }, new[] { size[0], size[1] }, new[] { 0.0, size[1] } };
        }
        public object GetCurveIds() => new object[] { 1, 2, 3, 4 };
        public eZCurve2DType GetCurveType(int curveId) => eZCurve2DType.Z_CURVE2D_LINE;
        public void EvaluateCurve(int curveId, double param, ref object point, ref object vectors)
        {
            var a = pts[(curveId - 1) % 4]; var b = pts[curveId % 4];
            double dx = b[0] - a[0], dy = b[1] - a[1], len = Math.Sqrt(dx * dx + dy * dy);
            point = new[] { a[0] + dx * param, a[1] + dy * param, 0.0 };
            vectors = new[] { dx / len, dy / len, 0.0 };
        }
        public void GetProfileXYAxes(ref object xAxis, ref object yAxis, ref object normal)
        {
            xAxis = new[] { 1.0, 0, 0 }; yAxis = new[] { 0, 1.0, 0 }; normal = new[] { 0, 0, 1.0 };
        }
        public void GetLineData(int curveId, ref object start, ref object end)
        {
            var a = pts[(curveId - 1) % 4]; var b = pts[curveId % 4];
            start = new[] { a[0], a[1], 0.0 }; end = new[] { b[0], b[1], 0.0 };
        }
        /// <summary>A box profile has lines only.</summary>
        public void GetCircleData(int curveId, ref object center, ref object radius) =>
            throw new ArgumentException("Curve " + curveId + " is not a circle.");
        public void GetArcData(int curveId, ref object center, ref object radius, ref object startAngle, ref object arcAngle) =>
            throw new ArgumentException("Curve " + curveId + " is not an arc.");
    }
}
