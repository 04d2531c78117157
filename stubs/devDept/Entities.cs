// Stand-in for devDept.Eyeshot.Entities and devDept.Eyeshot.Translators of the Eyeshot 3D
// viewer: entities (meshes, block references) and the OBJ file reader.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using devDept.Geometry;
using devDept.Graphics;

namespace devDept.Eyeshot.Entities
{
    public enum colorMethodType { byLayer, byEntity, byParent }

    public abstract class Entity
    {
        public Color Color { get; set; } = Color.Black;
        public colorMethodType ColorMethod { get; set; } = colorMethodType.byLayer;
        public string MaterialName { get; set; }
        public bool Visible { get; set; } = true;

        public virtual object Clone() => MemberwiseClone();

        /// <summary>The entity's corners or vertices, in its own space.</summary>
        internal abstract IEnumerable<Point3D> Points(ViewportLayout owner);
        /// <summary>The entity's edges, in its own space.</summary>
        internal abstract IEnumerable<KeyValuePair<Point3D, Point3D>> Edges(ViewportLayout owner);
    }

    /// <summary>A triangle or polygon mesh.</summary>
    public class Mesh : Entity
    {
        public Mesh(Point3D[] vertices, int[][] faces) { Vertices = vertices; Faces = faces; }

        public Point3D[] Vertices { get; private set; }
        public int[][] Faces { get; private set; }

        public override object Clone()
        {
            var m = (Mesh)MemberwiseClone();
            m.Vertices = (Point3D[])Vertices.Clone();
            m.Faces = (int[][])Faces.Clone();
            return m;
        }

        internal override IEnumerable<Point3D> Points(ViewportLayout owner) => Vertices;

        internal override IEnumerable<KeyValuePair<Point3D, Point3D>> Edges(ViewportLayout owner)
        {
            foreach (var f in Faces)
                for (int i = 0; i < f.Length; i++)
                    yield return new KeyValuePair<Point3D, Point3D>(Vertices[f[i]], Vertices[f[(i + 1) % f.Length]]);
        }
    }

    /// <summary>An instance of a named block, placed by a transformation.</summary>
    public class BlockReference : Entity
    {
        public BlockReference(double x, double y, double z, string blockName, double rotationAngle)
        {
            BlockName = blockName;
            Transformation.ThenRotate(rotationAngle, new Vector3D(0, 0, 1), new Point3D(0, 0, 0));
            Transformation.ThenTranslate(x, y, z);
        }

        public string BlockName { get; set; }
        internal Transformation Transformation { get; private set; } = new Transformation();

        public void Rotate(double angleInRadians, Vector3D axis, Point3D center) => Transformation.ThenRotate(angleInRadians, axis, center);

        public override object Clone()
        {
            var b = (BlockReference)MemberwiseClone();
            b.Transformation = new Transformation();
            Array.Copy(Transformation.M, b.Transformation.M, 12);
            return b;
        }

        internal override IEnumerable<Point3D> Points(ViewportLayout owner)
        {
            var block = owner?.Blocks[BlockName];
            if (block == null) yield break;
            foreach (var e in block.Entities)
                foreach (var p in e.Points(owner)) yield return Transformation.Apply(p);
        }

        internal override IEnumerable<KeyValuePair<Point3D, Point3D>> Edges(ViewportLayout owner)
        {
            var block = owner?.Blocks[BlockName];
            if (block == null) yield break;
            foreach (var e in block.Entities)
            {
                if (!e.Visible) continue;
                foreach (var edge in e.Edges(owner))
                    yield return new KeyValuePair<Point3D, Point3D>(Transformation.Apply(edge.Key), Transformation.Apply(edge.Value));
            }
        }
    }
}

namespace devDept.Eyeshot.Translators
{
    using devDept.Eyeshot.Entities;

    /// <summary>Reads a Wavefront OBJ file: one mesh per object or group, with the materials
    /// of its MTL library.</summary>
    public class ReadOBJ
    {
        private readonly string m_fileName;

        public ReadOBJ(string fileName) { m_fileName = fileName; }

        public bool Result { get; private set; }
        public Entity[] Entities { get; private set; } = new Entity[0];
        public MaterialKeyedCollection Materials { get; } = new MaterialKeyedCollection();

        public void DoWork()
        {
            try
            {
                Read();
                Result = true;
            }
            catch (IOException) { Result = false; }
            catch (UnauthorizedAccessException) { Result = false; }
            catch (FormatException) { Result = false; }
        }

        private static double Num(string s) => double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture);

        private void Read()
        {
            var vertices = new List<Point3D>();
            var meshes = new List<Entity>();
            var faces = new List<int[]>();
            string material = null;

            void Flush()
            {
                if (faces.Count == 0) return;
                var used = new Dictionary<int, int>();
                var local = new List<Point3D>();
                var localFaces = new List<int[]>();
                foreach (var f in faces)
                {
                    var nf = new int[f.Length];
                    for (int i = 0; i < f.Length; i++)
                    {
                        if (!used.TryGetValue(f[i], out int k)) { k = local.Count; used[f[i]] = k; local.Add(vertices[f[i]]); }
                        nf[i] = k;
                    }
                    localFaces.Add(nf);
                }
                meshes.Add(new Mesh(local.ToArray(), localFaces.ToArray()) { MaterialName = material, ColorMethod = colorMethodType.byEntity });
                faces.Clear();
            }

            foreach (var raw in File.ReadLines(m_fileName))
            {
                var line = raw.Trim();
                if (line.Length == 0 || line[0] == '#') continue;
                var parts = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                switch (parts[0])
                {
                    case "v":
                        vertices.Add(new Point3D(Num(parts[1]), Num(parts[2]), Num(parts[3])));
                        break;
                    case "f":
                        var f = new int[parts.Length - 1];
                        for (int i = 1; i < parts.Length; i++)
                        {
                            int idx = int.Parse(parts[i].Split('/')[0], CultureInfo.InvariantCulture);
                            f[i - 1] = idx < 0 ? vertices.Count + idx : idx - 1;
                        }
                        faces.Add(f);
                        break;
                    case "o":
                    case "g":
                        Flush();
                        break;
                    case "usemtl":
                        Flush();
                        material = parts.Length > 1 ? parts[1] : null;
                        break;
                    case "mtllib":
                        var lib = Path.Combine(Path.GetDirectoryName(m_fileName) ?? "", line.Substring(6).Trim());
                        if (File.Exists(lib)) ReadMaterials(lib);
                        break;
                }
            }
            Flush();
            Entities = meshes.ToArray();
        }

        private void ReadMaterials(string path)
        {
            Material current = null;
            foreach (var raw in File.ReadLines(path))
            {
                var parts = raw.Trim().Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length == 0) continue;
                if (parts[0] == "newmtl" && parts.Length > 1)
                {
                    current = new Material(parts[1]);
                    Materials.Add(current);
                }
                else if (current != null && parts[0] == "Kd" && parts.Length > 3)
                {
                    int C(string s) => Math.Max(0, Math.Min(255, (int)Math.Round(Num(s) * 255)));
                    current.Diffuse = Color.FromArgb(C(parts[1]), C(parts[2]), C(parts[3]));
                }
                else if (current != null && parts[0] == "d" && parts.Length > 1)
                {
                    current.Transparency = 1f - (float)Num(parts[1]);
                }
            }
        }
    }
}
