// Stand-in for devDept.Geometry (points, vectors, quaternions) of the Eyeshot 3D viewer.
using System;

namespace devDept.Geometry
{
    public class Point3D
    {
        public Point3D(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }

    public class Vector3D
    {
        public Vector3D(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        internal double Length => Math.Sqrt(X * X + Y * Y + Z * Z);
    }

    public class Quaternion
    {
        public Quaternion(double x, double y, double z, double w) { X = x; Y = y; Z = z; W = w; }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public double W { get; set; }
    }

    /// <summary>A rotation and translation of 3D points (row-major 3x4).</summary>
    internal class Transformation
    {
        internal readonly double[,] M = { { 1, 0, 0, 0 }, { 0, 1, 0, 0 }, { 0, 0, 1, 0 } };

        public Point3D Apply(Point3D p) => new Point3D(
            M[0, 0] * p.X + M[0, 1] * p.Y + M[0, 2] * p.Z + M[0, 3],
            M[1, 0] * p.X + M[1, 1] * p.Y + M[1, 2] * p.Z + M[1, 3],
            M[2, 0] * p.X + M[2, 1] * p.Y + M[2, 2] * p.Z + M[2, 3]);

        /// <summary>This followed by a turn of angle radians about axis through center.</summary>
        public void ThenRotate(double angle, Vector3D axis, Point3D center)
        {
            double len = axis.Length;
            if (len == 0) return;
            double x = axis.X / len, y = axis.Y / len, z = axis.Z / len;
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            var r = new double[,]
            {
                { t * x * x + c, t * x * y - s * z, t * x * z + s * y },
                { t * x * y + s * z, t * y * y + c, t * y * z - s * x },
                { t * x * z - s * y, t * y * z + s * x, t * z * z + c },
            };
            var n = new double[3, 4];
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                    n[i, j] = r[i, 0] * M[0, j] + r[i, 1] * M[1, j] + r[i, 2] * M[2, j];
                double tx = M[0, 3] - center.X, ty = M[1, 3] - center.Y, tz = M[2, 3] - center.Z;
                n[i, 3] = r[i, 0] * tx + r[i, 1] * ty + r[i, 2] * tz + (i == 0 ? center.X : i == 1 ? center.Y : center.Z);
            }
            Array.Copy(n, M, 12);
        }

        public void ThenTranslate(double x, double y, double z) { M[0, 3] += x; M[1, 3] += y; M[2, 3] += z; }
    }
}
