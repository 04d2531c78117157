// Stand-in for the CAD host's model export and scene images. Wavefront OBJ is written for real
// (the boxes of the element's parts, with a .mtl file when the OBJ setup asks for it); the
// solid-model formats (SAT, X_T, IGES, STEP) need the host's kernel, so the stand-in writes a
// plain text file naming the format and listing the parts' boxes. Images are top views of the
// boxes of the parts shown (neither suppressed nor hidden, nor in an element that is).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using interop.ValvaVik;

namespace HostScene
{
    public static class SceneExport
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private static readonly Dictionary<eZModelType, string> Extensions = new Dictionary<eZModelType, string>
        {
            [eZModelType.Z_MODEL_WAVEFRONG_OBJ] = ".obj",
            [eZModelType.Z_MODEL_SAT_R16] = ".sat",
            [eZModelType.Z_MODEL_X_T_160] = ".x_t",
            [eZModelType.Z_MODEL_IGES] = ".igs",
            [eZModelType.Z_MODEL_STEP] = ".stp",
        };

        /// <summary>The parts (with boxes) under and including e, with their transforms relative to e;
        /// not those suppressed, or in a suppressed element below e.</summary>
        public static IEnumerable<(SceneElement part, ZMathMatrix m)> Parts(SceneElement e)
        {
            foreach (var p in new[] { e }.Concat(e.Descendants()).Where(x => x.IsPart && x.Size != null && !Within(x, e, a => a.Suppressed)))
            {
                var m = new ZMathMatrix();
                for (var x = p; x != null && x != e; x = x.Parent) m.MultiplyBy(x.Position);
                yield return (p, m);
            }
        }

        /// <summary>True when p or an element above it, up to e, is so.</summary>
        public static bool Within(SceneElement p, SceneElement e, Func<SceneElement, bool> test)
        {
            for (var x = p; x != null; x = x == e ? null : x.Parent) if (test(x)) return true;
            return false;
        }

        public static void Export(SceneElement e, string fileName, eZModelType type, SceneApp app)
        {
            string path = SceneXml.ToLocalPath(fileName);
            string ext = Extensions[type];
            if (!path.EndsWith(ext, StringComparison.OrdinalIgnoreCase)) path += ext;
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(path)));
            if (type == eZModelType.Z_MODEL_WAVEFRONG_OBJ) WriteObj(e, path, app?.ObjExportSetup ?? new ZObjExportSetup());
            else WriteText(e, path, type);
        }

        private static void WriteObj(SceneElement e, string path, ZObjExportSetup setup)
        {
            string nl = setup.EndOfLine == eZEndOfLineType.Z_PC ? "\r\n" : setup.EndOfLine == eZEndOfLineType.Z_MAC ? "\r" : "\n";
            var sb = new StringBuilder();
            string mtl = Path.ChangeExtension(path, ".mtl");
            if (setup.OutputMaterialFile) sb.Append("mtllib ").Append(mtl).Append(nl);
            int vbase = 1;
            // faces of a box by vertex index (bits: x 1, y 2, z 4), outward
            int[][] quads = { new[] { 0, 2, 3, 1 }, new[] { 4, 5, 7, 6 }, new[] { 0, 1, 5, 4 }, new[] { 2, 6, 7, 3 }, new[] { 0, 4, 6, 2 }, new[] { 1, 3, 7, 5 } };
            foreach (var (part, m) in Parts(e))
            {
                sb.Append("g ").Append(part.Name.Replace(' ', '_')).Append(nl);
                if (setup.OutputMaterialFile) sb.Append("usemtl ").Append(MaterialOf(part)).Append(nl);
                foreach (var c in ZBody.Corners(part.Size))
                {
                    double x = c[0], y = c[1], z = c[2];
                    m.TransformPoint(ref x, ref y, ref z);
                    sb.Append(string.Format(Inv, "v {0:0.######} {1:0.######} {2:0.######}", x, y, z)).Append(nl);
                }
                foreach (var q in quads)
                    sb.Append("f ").Append(string.Join(" ", q.Select(i => (vbase + i).ToString(Inv)))).Append(nl);
                vbase += 8;
            }
            File.WriteAllText(path, sb.ToString());
            if (setup.OutputMaterialFile)
            {
                var mats = Parts(e).Select(p => MaterialOf(p.part)).Distinct();
                File.WriteAllText(mtl, string.Concat(mats.Select(n => "newmtl " + n + nl + "Kd 0.8 0.8 0.8" + nl)));
            }
        }

        private static string MaterialOf(SceneElement part)
        {
            foreach (var s in part.Attributes.Sets)
                foreach (var a in s.Attributes)
                    if (string.Equals(a.Name, "Material", StringComparison.OrdinalIgnoreCase) && a.AttributeValue != null)
                        return Convert.ToString(a.AttributeValue, Inv).Replace(' ', '_');
            return "default";
        }

        private static void WriteText(SceneElement e, string path, eZModelType type)
        {
            var sb = new StringBuilder();
            sb.AppendLine("host stand-in export " + type + " of " + e.Name);
            foreach (var (part, m) in Parts(e))
            {
                double x = 0, y = 0, z = 0;
                m.TransformPoint(ref x, ref y, ref z);
                sb.AppendLine(string.Format(Inv, "box {0} size {1} {2} {3} at {4} {5} {6}", part.Name, part.Size[0], part.Size[1], part.Size[2], x, y, z));
            }
            File.WriteAllText(path, sb.ToString());
        }
    }

    public static class SceneImage
    {
        public static void Write(SceneDoc doc, string fileName, eZImageFormat format, int width, int height, HashSet<int> ids)
        {
            string path = SceneXml.ToLocalPath(fileName);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(path)));
            var boxes = new List<RectangleF>();
            foreach (var (part, m) in SceneExport.Parts(doc.Root))
            {
                // what the display hides (the part or an element above it; the scene's own flag
                // hides nothing) is not in the picture
                if (ids != null && !ids.Contains(part.Id) || SceneExport.Within(part, doc.Root, a => a.Hidden && a != doc.Root)) continue;
                var pts = ZBody.Corners(part.Size).Select(c => { double x = c[0], y = c[1], z = c[2]; m.TransformPoint(ref x, ref y, ref z); return new PointF((float)x, (float)y); }).ToList();
                float x0 = pts.Min(p => p.X), y0 = pts.Min(p => p.Y);
                boxes.Add(new RectangleF(x0, y0, pts.Max(p => p.X) - x0, pts.Max(p => p.Y) - y0));
            }
            using (var bmp = new Bitmap(Math.Max(1, width), Math.Max(1, height)))
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                if (boxes.Count > 0)
                {
                    float minX = boxes.Min(b => b.Left), minY = boxes.Min(b => b.Top), maxX = boxes.Max(b => b.Right), maxY = boxes.Max(b => b.Bottom);
                    float scale = Math.Min((width - 20) / Math.Max(1e-6f, maxX - minX), (height - 20) / Math.Max(1e-6f, maxY - minY));
                    foreach (var b in boxes)
                        g.DrawRectangle(Pens.Black, 10 + (b.Left - minX) * scale, height - 10 - (b.Bottom - minY) * scale, Math.Max(1, b.Width * scale), Math.Max(1, b.Height * scale));
                }
                var f = format == eZImageFormat.Z_IMAGE_JPG ? ImageFormat.Jpeg : format == eZImageFormat.Z_IMAGE_PNG ? ImageFormat.Png : ImageFormat.Bmp;
                bmp.Save(path, f);
            }
        }
    }
}
