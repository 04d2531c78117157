// Stand-in for the CAD host's scene files: a scene is a plain XML file a user can write by hand.
// Lengths in the file are millimetres, angles degrees. Example (see stubs/ironcad/cabinet.scene.xml):
//   <scene name="Cabinet">
//     <assembly id="1" name="Cabinet" position="0 0 0" bomPartNumber="CAB-01">
//       <part id="2" name="Side left" size="18 560 720" position="0 0 0">
//         <attributeSet name="OKEPanello"><attribute name="Material" value="Oak" /></attributeSet>
//         <customProperty name="GARDENIA_ID" value="P1" />
//         <shape><component kind="triVariable"><variable kind="2" index="1" value="PROPanel" /></component></shape>
//       </part>
//     </assembly>
//   </scene>
// Element tags: assembly, part, sheetmetalPart, facetPart, profilePart, feature, wire, wirePart.
// Element attributes: id, name, size (x y z), position (x y z), rotation (axis x y z and angle),
// matrix (16 values, row by row, translation in mm; instead of position/rotation), suppressed,
// hidden, bomPartNumber, bomDescription, includedInBOM, userQuantity, external, operation,
// featureType and shapeType (features: extrude, the default, turn, compound for a multi-hole or
// multi-slot feature holding its own shapes), link (elements with the same link value are linked).
// Values carry type="string" (default), "int", "double" or "bool". A finish component holds the
// part's transparency and texture, and textures of single faces:
//   <component kind="triShapeFinish" texture="oak.png"><faceTexture face="2" texture="walnut.png" /></component>
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using DordaTra;
using interop.ValvaVik;

namespace HostScene
{
    /// <summary>
    /// Reads and writes a scene tree as XML: FromXml recurses through tags listed in Tags, turning
    /// millimetres (size, position, matrix translation, wire points) into metres by dividing by
    /// 1000, and ToXml walks back multiplying by 1000, leaving out attributes that hold their
    /// default. Elements sharing a link value are collected while reading and get their common list
    /// as LinkGroup only after the whole tree is read; writing names each distinct group L1, L2 and
    /// so on in order first met. A transform is written as position and axis-angle rotation unless
    /// its 3x3 determinant differs from 1 or its bottom row from 0 0 0 1, which forces a full
    /// matrix.
    /// </summary>
    public static class SceneXml
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private static readonly Dictionary<string, eZElementType> Tags = new Dictionary<string, eZElementType>
        {
            ["assembly"] = eZElementType.Z_ELEMENT_ASSEMBLY,
            ["part"] = eZElementType.Z_ELEMENT_PART,
            ["sheetmetalPart"] = eZElementType.Z_ELEMENT_SHEETMETAL_PART,
            ["facetPart"] = eZElementType.Z_ELEMENT_FACET_PART,
            ["profilePart"] = eZElementType.Z_ELEMENT_PROFILE_PART,
            ["feature"] = eZElementType.Z_ELEMENT_FEATURE,
            ["wire"] = eZElementType.Z_ELEMENT_WIRE,
            ["wirePart"] = eZElementType.Z_ELEMENT_WIRE_PART,
        };

        public static SceneDoc Load(string fileName)
        {
            var x = XDocument.Load(ToLocalPath(fileName)).Root;
            var doc = FromXml(x);
            doc.FilePath = Path.GetFullPath(ToLocalPath(fileName));
            doc.Modified = false;
            return doc;
        }

        /// <summary>Backslash paths written by the parts work here too.</summary>
        public static string ToLocalPath(string path) =>
            Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;

        public static SceneDoc FromXml(XElement x)
        {
            var doc = new SceneDoc { Name = (string)x.Attribute("name") ?? "Scene" };
            if (x.Attribute("guid") != null) doc.FileGUID = (string)x.Attribute("guid");
            var links = new Dictionary<string, List<SceneElement>>();
            foreach (var p in x.Elements("property")) doc.DocProperties[(string)p.Attribute("name")] = ReadValue(p);
            foreach (var el in x.Elements().Where(e => Tags.ContainsKey(e.Name.LocalName)))
                doc.Root.Children.Add(ReadElement(el, doc.Root, links));
            foreach (var a in x.Elements("attributeSet")) ReadAttributeSet(a, doc.Root.Attributes);
            doc.Register(doc.Root);
            foreach (var g in links.Values) foreach (var e in g) e.LinkGroup = g;
            var confs = x.Element("configurations");
            if (confs != null)
            {
                doc.Configurations.All.Clear();
                foreach (var c in confs.Elements("configuration"))
                {
                    var conf = doc.Configurations.Add((string)c.Attribute("name"), (bool?)c.Attribute("default") ?? false);
                    foreach (var s in c.Elements("suppressed")) conf.Suppressed[(int)s.Attribute("id")] = (bool?)s.Attribute("value") ?? true;
                }
                var active = doc.Configurations.All.FirstOrDefault(c => c.Name == (string)confs.Attribute("active"));
                if (active != null) doc.Configurations.Active = active;
                if (doc.Configurations.All.Count == 0) doc.Configurations.Add("Default", true);
            }
            foreach (var s in x.Elements("selected")) doc.Selection.Add(doc.Find((int)s.Attribute("id")));
            return doc;
        }

        /// <summary>Reads a scene file as one element: its single top-level element, or an
        /// assembly named after the file holding them all.</summary>
        public static SceneElement LoadElement(string fileName)
        {
            var doc = Load(fileName);
            var top = doc.Root.Children.ToList();
            SceneElement e;
            if (top.Count == 1) e = top[0];
            else
            {
                e = new SceneElement(eZElementType.Z_ELEMENT_ASSEMBLY, Path.GetFileNameWithoutExtension(fileName));
                foreach (var c in top) { c.Parent = e; e.Children.Add(c); }
            }
            doc.Root.Children.Clear();
            e.Parent = null;
            foreach (var d in new[] { e }.Concat(e.Descendants())) d.Id = 0;
            return e;
        }

        private static SceneElement ReadElement(XElement x, SceneElement parent, Dictionary<string, List<SceneElement>> links)
        {
            var e = new SceneElement(Tags[x.Name.LocalName], (string)x.Attribute("name") ?? x.Name.LocalName) { Parent = parent };
            e.Id = (int?)x.Attribute("id") ?? 0;
            if (x.Attribute("size") != null) e.Size = Numbers((string)x.Attribute("size"), 3).Select(v => v / 1000).ToArray();
            e.Position = ReadTransform(x);
            e.Suppressed = (bool?)x.Attribute("suppressed") ?? false;
            e.Hidden = (bool?)x.Attribute("hidden") ?? false;
            e.BOMPartNumber = (string)x.Attribute("bomPartNumber") ?? "";
            e.BOMDescription = (string)x.Attribute("bomDescription") ?? "";
            e.IncludedInBOM = (bool?)x.Attribute("includedInBOM") ?? true;
            if (x.Attribute("userQuantity") != null) { e.UseUserSetBOMQuantity = true; e.UserSetBOMQuantity = (int)x.Attribute("userQuantity"); }
            e.ExternalFile = (string)x.Attribute("external");
            if (x.Attribute("operation") != null) e.Operation = (eZOperationType)Enum.Parse(typeof(eZOperationType), (string)x.Attribute("operation"));
            if (x.Attribute("featureType") != null) e.FeatureType = (eZFeatureType)Enum.Parse(typeof(eZFeatureType), (string)x.Attribute("featureType"));
            var link = (string)x.Attribute("link");
            if (link != null)
            {
                if (!links.TryGetValue(link, out var g)) links[link] = g = new List<SceneElement>();
                g.Add(e);
            }
            foreach (var a in x.Elements("attributeSet")) ReadAttributeSet(a, e.Attributes);
            foreach (var p in x.Elements("customProperty")) e.CustomProperties.Props.Add(new KeyValuePair<string, object>((string)p.Attribute("name"), ReadValue(p)));
            foreach (var c in x.Elements("connector")) e.Connectors.Add(ReadTransform(c));
            foreach (var l in x.Elements("line")) e.WireLines.Add(Numbers((string)l.Attribute("points"), 6).Select(v => v / 1000).ToArray());
            var shape = x.Element("shape");
            if (shape != null) e.ShapeData = ReadShape(shape);
            if (x.Attribute("shapeType") != null)
                (e.ShapeData ?? (e.ShapeData = new ShapeData())).Type = (EyeShapeTypes)Enum.Parse(typeof(EyeShapeTypes), "tri" + (string)x.Attribute("shapeType") + "Shape", true);
            foreach (var c in x.Elements().Where(c => Tags.ContainsKey(c.Name.LocalName)))
                e.Children.Add(ReadElement(c, e, links));
            return e;
        }

        private static void ReadAttributeSet(XElement x, SceneAttributeMgr mgr)
        {
            var set = (SceneAttributeSet)mgr.CreateAttributeSet((string)x.Attribute("name"));
            foreach (var a in x.Elements("attribute")) set.Add((string)a.Attribute("name"), ReadValue(a));
        }

        private static ShapeData ReadShape(XElement x)
        {
            var d = new ShapeData { SystemName = (string)x.Attribute("systemName") };
            foreach (var c in x.Elements("component"))
            {
                var kind = (EyeShapeComponentTypes)Enum.Parse(typeof(EyeShapeComponentTypes), (string)c.Attribute("kind"));
                var comp = new Component(kind);
                comp.SurfaceFinish.Transparency = (int?)c.Attribute("transparency") ?? 0;
                comp.SurfaceFinish.Texture = (string)c.Attribute("texture") ?? "";
                foreach (var f in c.Elements("faceTexture")) comp.SurfaceFinish.FaceTextures[(int)f.Attribute("face")] = (string)f.Attribute("texture");
                foreach (var v in c.Elements("variable"))
                    comp.Variables[((int)v.Attribute("kind"), (int?)v.Attribute("index") ?? 0)] =
                        new Component.Var { Value = ReadValue(v), Lock = (bool?)v.Attribute("lock") ?? false, Expression = (string)v.Attribute("expression") };
                foreach (var p in c.Elements("parameter"))
                    comp.Parameters.Add(new Component.Param
                    {
                        Id = (int)p.Attribute("id"), Name = (string)p.Attribute("name"),
                        Value = double.Parse((string)p.Attribute("value") ?? "0", Inv),
                        Expression = (string)p.Attribute("expression") ?? "", Notes = (string)p.Attribute("notes") ?? "",
                        Type = (int?)p.Attribute("type") ?? 0
                    });
                d.Of(kind).Add(comp);
            }
            return d;
        }

        private static object ReadValue(XElement x)
        {
            string v = (string)x.Attribute("value");
            switch ((string)x.Attribute("type") ?? "string")
            {
                case "int": return int.Parse(v, Inv);
                case "double": return double.Parse(v, Inv);
                case "bool": return bool.Parse(v);
                case "null": return null;
                default: return v;
            }
        }

        private static double[] Numbers(string s, int n)
        {
            var parts = s.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Select(p => double.Parse(p, Inv)).ToArray();
            if (parts.Length != n) throw new FormatException("Expected " + n + " numbers: " + s);
            return parts;
        }

        private static ZMathMatrix ReadTransform(XElement x)
        {
            if (x.Attribute("matrix") != null)
            {
                var v = Numbers((string)x.Attribute("matrix"), 16);
                v[3] /= 1000; v[7] /= 1000; v[11] /= 1000;
                return new ZMathMatrix(v);
            }
            var m = new ZMathMatrix();
            if (x.Attribute("rotation") != null)
            {
                var r = Numbers((string)x.Attribute("rotation"), 4);
                m = Component.AxisAngleMatrix(r[0], r[1], r[2], r[3]);
            }
            if (x.Attribute("position") != null)
            {
                var p = Numbers((string)x.Attribute("position"), 3);
                m.SetTranslation(p[0] / 1000, p[1] / 1000, p[2] / 1000);
            }
            return m;
        }

        // ---- writing ----

        public static void Save(SceneDoc doc, string fileName)
        {
            var x = ToXml(doc);
            var path = ToLocalPath(fileName);
            Write(x, path);
            doc.FilePath = Path.GetFullPath(path);
            doc.Modified = false;
        }

        public static void SaveElement(SceneElement e, string fileName)
        {
            var links = new Dictionary<List<SceneElement>, string>();
            var x = new XElement("scene", new XAttribute("name", Path.GetFileNameWithoutExtension(fileName)), WriteElement(e, links));
            var path = ToLocalPath(fileName);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(path)));
            Write(x, path);
        }

        /// <summary>UTF-8 without a byte-order mark, two-space indents, a final line end.</summary>
        private static void Write(XElement x, string path)
        {
            var settings = new System.Xml.XmlWriterSettings { Indent = true, IndentChars = "  ", Encoding = new System.Text.UTF8Encoding(false) };
            using (var w = System.Xml.XmlWriter.Create(path, settings)) new XDocument(new XDeclaration("1.0", "utf-8", null), x).Save(w);
            File.AppendAllText(path, Environment.NewLine);
        }

        public static XElement ToXml(SceneDoc doc)
        {
            var links = new Dictionary<List<SceneElement>, string>();
            var x = new XElement("scene", new XAttribute("name", doc.Name));
            foreach (var p in doc.DocProperties.All) x.Add(WriteValue(new XElement("property", new XAttribute("name", p.Key)), p.Value));
            foreach (var s in doc.Root.Attributes.Sets) x.Add(WriteAttributeSet(s));
            var cm = doc.Configurations;
            if (!(cm.All.Count == 1 && cm.All[0].Name == "Default" && cm.All[0].IsDefault && cm.All[0].Suppressed.Count == 0))
                x.Add(new XElement("configurations", new XAttribute("active", cm.Active.Name),
                    cm.All.Select(c => new XElement("configuration", new XAttribute("name", c.Name),
                        c.IsDefault ? new XAttribute("default", "true") : null,
                        c.Suppressed.Select(s => new XElement("suppressed", new XAttribute("id", s.Key), s.Value ? null : new XAttribute("value", "false")))))));
            foreach (var e in doc.Root.Children) x.Add(WriteElement(e, links));
            foreach (var s in doc.Selection.Items) x.Add(new XElement("selected", new XAttribute("id", s.Id)));
            return x;
        }

        private static string TagOf(eZElementType t) => Tags.First(kv => kv.Value == t).Key;

        private static XElement WriteElement(SceneElement e, Dictionary<List<SceneElement>, string> links)
        {
            var x = new XElement(Tags.ContainsValue(e.ElementType) ? TagOf(e.ElementType) : "assembly");
            if (e.Id > 0) x.Add(new XAttribute("id", e.Id));
            x.Add(new XAttribute("name", e.Name ?? ""));
            if (e.Size != null) x.Add(new XAttribute("size", Format(e.Size.Select(v => v * 1000))));
            WriteTransform(x, e.Position);
            if (e.Suppressed) x.Add(new XAttribute("suppressed", "true"));
            if (e.Hidden) x.Add(new XAttribute("hidden", "true"));
            if (!string.IsNullOrEmpty(e.BOMPartNumber)) x.Add(new XAttribute("bomPartNumber", e.BOMPartNumber));
            if (!string.IsNullOrEmpty(e.BOMDescription)) x.Add(new XAttribute("bomDescription", e.BOMDescription));
            if (!e.IncludedInBOM) x.Add(new XAttribute("includedInBOM", "false"));
            if (e.UseUserSetBOMQuantity) x.Add(new XAttribute("userQuantity", e.UserSetBOMQuantity));
            if (e.ExternalFile != null) x.Add(new XAttribute("external", e.ExternalFile));
            if (e.ElementType == eZElementType.Z_ELEMENT_FEATURE)
            {
                x.Add(new XAttribute("operation", e.Operation.ToString()));
                if (e.FeatureType != eZFeatureType.Z_FEATURE_UNKNOWN) x.Add(new XAttribute("featureType", e.FeatureType.ToString()));
                if (e.ShapeData?.Type != null) x.Add(new XAttribute("shapeType", e.ShapeData.Type.Value.ToString().Substring(3).Replace("Shape", "")));
            }
            if (e.LinkGroup != null)
            {
                if (!links.TryGetValue(e.LinkGroup, out var name)) links[e.LinkGroup] = name = "L" + (links.Count + 1);
                x.Add(new XAttribute("link", name));
            }
            foreach (var s in e.Attributes.Sets) x.Add(WriteAttributeSet(s));
            foreach (var p in e.CustomProperties.Props) x.Add(WriteValue(new XElement("customProperty", new XAttribute("name", p.Key)), p.Value));
            foreach (var c in e.Connectors) { var cx = new XElement("connector"); WriteTransform(cx, c); x.Add(cx); }
            foreach (var l in e.WireLines) x.Add(new XElement("line", new XAttribute("points", Format(l.Select(v => v * 1000)))));
            if (e.ShapeData != null && (e.ShapeData.SystemName != null || e.ShapeData.Components.Values.Any(l => l.Any(HasData))))
                x.Add(WriteShape(e.ShapeData));
            foreach (var c in e.Children) x.Add(WriteElement(c, links));
            return x;
        }

        private static bool HasData(Component c) =>
            c.Variables.Count > 0 || c.Parameters.Count > 0 || c.SurfaceFinish.Transparency != 0
            || c.SurfaceFinish.Texture != "" || c.SurfaceFinish.FaceTextures.Count > 0
            || !(c.Kind == EyeShapeComponentTypes.triPosition || c.Kind == EyeShapeComponentTypes.triSizeBox
                 || c.Kind == EyeShapeComponentTypes.triHistory || c.Kind == EyeShapeComponentTypes.triShapeFinish
                 || c.Kind == EyeShapeComponentTypes.triGroup || c.Kind == EyeShapeComponentTypes.triProfile || c.Kind == EyeShapeComponentTypes.triSweep);

        private static XElement WriteShape(ShapeData d)
        {
            var x = new XElement("shape");
            if (d.SystemName != null) x.Add(new XAttribute("systemName", d.SystemName));
            foreach (var kv in d.Components)
                foreach (var c in kv.Value.Where(HasData))
                {
                    var cx = new XElement("component", new XAttribute("kind", kv.Key.ToString()));
                    if (c.SurfaceFinish.Transparency != 0) cx.Add(new XAttribute("transparency", c.SurfaceFinish.Transparency));
                    if (c.SurfaceFinish.Texture != "") cx.Add(new XAttribute("texture", c.SurfaceFinish.Texture));
                    foreach (var f in c.SurfaceFinish.FaceTextures) cx.Add(new XElement("faceTexture", new XAttribute("face", f.Key), new XAttribute("texture", f.Value)));
                    foreach (var v in c.Variables)
                    {
                        var vx = new XElement("variable", new XAttribute("kind", v.Key.kind));
                        if (v.Key.index != 0) vx.Add(new XAttribute("index", v.Key.index));
                        WriteValue(vx, v.Value.Value);
                        if (v.Value.Lock) vx.Add(new XAttribute("lock", "true"));
                        if (v.Value.Expression != null) vx.Add(new XAttribute("expression", v.Value.Expression));
                        cx.Add(vx);
                    }
                    foreach (var p in c.Parameters)
                    {
                        var px = new XElement("parameter", new XAttribute("id", p.Id), new XAttribute("name", p.Name ?? ""), new XAttribute("value", p.Value.ToString("R", Inv)));
                        if (p.Expression != "") px.Add(new XAttribute("expression", p.Expression));
                        if (p.Notes != "") px.Add(new XAttribute("notes", p.Notes));
                        if (p.Type != 0) px.Add(new XAttribute("type", p.Type));
                        cx.Add(px);
                    }
                    x.Add(cx);
                }
            return x;
        }

        private static XElement WriteAttributeSet(SceneAttributeSet s) =>
            new XElement("attributeSet", new XAttribute("name", s.Name),
                s.Attributes.Select(a => WriteValue(new XElement("attribute", new XAttribute("name", a.Name)), a.AttributeValue)));

        private static XElement WriteValue(XElement x, object v)
        {
            switch (v)
            {
                case null: x.Add(new XAttribute("value", ""), new XAttribute("type", "null")); break;
                case bool b: x.Add(new XAttribute("value", b ? "true" : "false"), new XAttribute("type", "bool")); break;
                case int i: x.Add(new XAttribute("value", i.ToString(Inv)), new XAttribute("type", "int")); break;
                case short s: x.Add(new XAttribute("value", s.ToString(Inv)), new XAttribute("type", "int")); break;
                case long l: x.Add(new XAttribute("value", l.ToString(Inv)), new XAttribute("type", "int")); break;
                case double d: x.Add(new XAttribute("value", d.ToString("R", Inv)), new XAttribute("type", "double")); break;
                case float f: x.Add(new XAttribute("value", ((double)f).ToString("R", Inv)), new XAttribute("type", "double")); break;
                case decimal m: x.Add(new XAttribute("value", ((double)m).ToString("R", Inv)), new XAttribute("type", "double")); break;
                default: x.Add(new XAttribute("value", Convert.ToString(v, Inv))); break;
            }
            return x;
        }

        private static string Format(IEnumerable<double> values) =>
            string.Join(" ", values.Select(v => Math.Round(v, 9).ToString("R", Inv)));

        private static void WriteTransform(XElement x, ZMathMatrix m)
        {
            double det = m[0, 0] * (m[1, 1] * m[2, 2] - m[1, 2] * m[2, 1]) - m[0, 1] * (m[1, 0] * m[2, 2] - m[1, 2] * m[2, 0]) + m[0, 2] * (m[1, 0] * m[2, 1] - m[1, 1] * m[2, 0]);
            if (Math.Abs(det - 1) > 1e-9 || m[3, 0] != 0 || m[3, 1] != 0 || m[3, 2] != 0 || m[3, 3] != 1)
            {
                var v = (double[])m.Data;
                v[3] *= 1000; v[7] *= 1000; v[11] *= 1000;
                x.Add(new XAttribute("matrix", Format(v)));
                return;
            }
            if (m[0, 3] != 0 || m[1, 3] != 0 || m[2, 3] != 0 || x.Name == "connector")
                x.Add(new XAttribute("position", Format(new[] { m[0, 3] * 1000, m[1, 3] * 1000, m[2, 3] * 1000 })));
            Component.MatrixAxisAngle(m, out double ax, out double ay, out double az, out double a);
            if (Math.Abs(a) > 1e-9) x.Add(new XAttribute("rotation", Format(new[] { ax, ay, az, a })));
        }
    }
}
