// Stand-in for the CAD host's body of a part: a box from the part's origin to its size, in the
// part's own frame (metres). One object serves as IZBody, IZBodyFace, IZBodyEdge and
// IZBodyVertex, as the parts cast it. Ids: faces 1-6 (1 -Z, 2 +Z, 3 -Y, 4 +Y, 5 -X, 6 +X),
// edges 101-112, vertices 201-208 (vertex 201+i has x, y, z at max when bit 0, 1, 2 of i is set).
using System;
using System.Collections.Generic;
using System.Linq;
using HostScene;

namespace interop.ValvaVik
{
    public class ZBody : IZBody, IZBodyFace, IZBodyEdge, IZBodyVertex
    {
        private readonly double[] size;
        private static readonly int[][] edgeVertices = BuildEdges();

        public ZBody(SceneElement part) : this(part.Size) { Part = part; }
        public ZBody(double[] size) { this.size = (double[])size.Clone(); }

        public SceneElement Part { get; }

        internal static IEnumerable<double[]> Corners(double[] s)
        {
            for (int i = 0; i < 8; i++) yield return new[] { (i & 1) != 0 ? s[0] : 0, (i & 2) != 0 ? s[1] : 0, (i & 4) != 0 ? s[2] : 0 };
        }

        private static int[][] BuildEdges()
        {
            var list = new List<int[]>();
            for (int i = 0; i < 8; i++)
                for (int b = 0; b < 3; b++)
                    if ((i & (1 << b)) == 0) list.Add(new[] { i, i | (1 << b) });
            return list.ToArray();
        }

        private double[] Vertex(int index) => Corners(size).ElementAt(index);

        /// <summary>Axis (0 x, 1 y, 2 z) and side (false min, true max) of a face.</summary>
        private static void FaceAxis(int faceId, out int axis, out bool max)
        {
            if (faceId < 1 || faceId > 6) throw new ArgumentException("No face " + faceId);
            axis = faceId <= 2 ? 2 : faceId <= 4 ? 1 : 0;
            max = faceId % 2 == 0;
        }

        public static int FaceId(int axis, bool max) => (axis == 2 ? 1 : axis == 1 ? 3 : 5) + (max ? 1 : 0);

        private bool VertexOnFace(int v, int faceId)
        {
            FaceAxis(faceId, out int axis, out bool max);
            return ((v & (1 << axis)) != 0) == max;
        }

        /// <summary>The vertex ids of a face, in order around its outer loop: anticlockwise seen
        /// from outside (about the face's outward normal), as the host lists them.</summary>
        public int[] GetFaceVertexIds(int faceId)
        {
            FaceAxis(faceId, out int axis, out bool max);
            int a = (axis + (max ? 1 : 2)) % 3, b = (axis + (max ? 2 : 1)) % 3;
            int bit = max ? 1 << axis : 0;
            return new[] { bit, bit | 1 << a, bit | 1 << a | 1 << b, bit | 1 << b }.Select(i => 201 + i).ToArray();
        }

        public double[] FaceNormal(int faceId)
        {
            FaceAxis(faceId, out int axis, out bool max);
            var n = new double[3];
            n[axis] = max ? 1 : -1;
            return n;
        }

        // ---- IZBody ----
        public object GetFaceIds() => new object[] { 1, 2, 3, 4, 5, 6 };
        public object GetEdgeIds() => Enumerable.Range(101, 12).Cast<object>().ToArray();
        public int GetFacesCount() => 6;
        public object GetPosition(int vertexId)
        {
            var v = Vertex(vertexId - 201);
            return new object[] { v[0], v[1], v[2] };
        }
        public object GetBoundingBox() => new[] { 0, 0, 0, size[0], size[1], size[2] };

        // ---- IZBodyFace ----
        public IZFace GetFace(int faceId)
        {
            FaceAxis(faceId, out int axis, out _);
            return new ZFace(size[(axis + 1) % 3] * size[(axis + 2) % 3]);
        }
        public eZSurfaceType GetFaceType(int faceId) { FaceAxis(faceId, out _, out _); return eZSurfaceType.Z_SURFACE_PLANE; }
        public void GetFaceMidInfo(int faceId, ref ZMathPoint point, ref ZMathVector normal)
        {
            FaceAxis(faceId, out int axis, out bool max);
            var c = new[] { size[0] / 2, size[1] / 2, size[2] / 2 };
            c[axis] = max ? size[axis] : 0;
            point = new ZMathPoint(c[0], c[1], c[2]);
            var n = FaceNormal(faceId);
            normal = new ZMathVector(n[0], n[1], n[2]);
        }
        public object GetFaceBoundingBox(int faceId)
        {
            FaceAxis(faceId, out int axis, out bool max);
            var bb = new[] { 0, 0, 0, size[0], size[1], size[2] };
            bb[axis] = bb[axis + 3] = max ? size[axis] : 0;
            return bb;
        }
        eZSurfaceType IZBodyFace.this[int faceId] => GetFaceType(faceId);

        // ---- IZBodyEdge ----
        private double[][] EdgePoints(int edgeId)
        {
            if (edgeId < 101 || edgeId > 112) throw new ArgumentException("No edge " + edgeId);
            var e = edgeVertices[edgeId - 101];
            return new[] { Vertex(e[0]), Vertex(e[1]) };
        }
        public IZEdgeCurve GetEdge(int edgeId) { var p = EdgePoints(edgeId); return new ZLineCurve(p[0], p[1]); }
        public void GetEdgeFaceIds(int edgeId, ref object faceIds)
        {
            var e = edgeVertices[edgeId - 101];
            faceIds = Enumerable.Range(1, 6).Where(f => VertexOnFace(e[0], f) && VertexOnFace(e[1], f)).Cast<object>().ToArray();
        }
        private void EdgeInfo(int edgeId, double t, ref ZMathPoint point, ref ZMathVector tangent)
        {
            var p = EdgePoints(edgeId);
            point = new ZMathPoint(p[0][0] + (p[1][0] - p[0][0]) * t, p[0][1] + (p[1][1] - p[0][1]) * t, p[0][2] + (p[1][2] - p[0][2]) * t);
            double len = Math.Sqrt(Enumerable.Range(0, 3).Sum(i => (p[1][i] - p[0][i]) * (p[1][i] - p[0][i])));
            tangent = len == 0 ? new ZMathVector() : new ZMathVector((p[1][0] - p[0][0]) / len, (p[1][1] - p[0][1]) / len, (p[1][2] - p[0][2]) / len);
        }
        public void GetEdgeStartInfo(int edgeId, ref ZMathPoint point, ref ZMathVector tangent) => EdgeInfo(edgeId, 0, ref point, ref tangent);
        public void GetEdgeMidInfo(int edgeId, ref ZMathPoint point, ref ZMathVector tangent) => EdgeInfo(edgeId, 0.5, ref point, ref tangent);
        public void GetEdgeEndInfo(int edgeId, ref ZMathPoint point, ref ZMathVector tangent) => EdgeInfo(edgeId, 1, ref point, ref tangent);
        eZCurve3DType IZBodyEdge.this[int edgeId] { get { EdgePoints(edgeId); return eZCurve3DType.Z_CURVE3D_LINE; } }
    }

    public class ZFace : IZFace
    {
        private readonly double area;
        public ZFace(double area) { this.area = area; }
        public void GetArea(double accuracy, ref double achievedAccuracy, ref double area)
        {
            achievedAccuracy = 0;
            area = this.area;
        }
    }

    /// <summary>A straight edge, parameterised by length from its start.</summary>
    public class ZLineCurve : IZEdgeCurve
    {
        private readonly double[] a, b;
        private readonly double len;
        public ZLineCurve(double[] a, double[] b)
        {
            this.a = a; this.b = b;
            len = Math.Sqrt((b[0] - a[0]) * (b[0] - a[0]) + (b[1] - a[1]) * (b[1] - a[1]) + (b[2] - a[2]) * (b[2] - a[2]));
        }
        public void GetParameterRange(ref double start, ref double end) { start = 0; end = len; }
        public void Evaluate(double param, ref ZMathPoint point, ref ZMathVector normal, ref ZMathVector tangent)
        {
            double t = len == 0 ? 0 : param / len;
            point = new ZMathPoint(a[0] + (b[0] - a[0]) * t, a[1] + (b[1] - a[1]) * t, a[2] + (b[2] - a[2]) * t);
            tangent = len == 0 ? new ZMathVector() : new ZMathVector((b[0] - a[0]) / len, (b[1] - a[1]) / len, (b[2] - a[2]) / len);
            normal = new ZMathVector();
        }
    }
}
