// Stand-in for the host API's math classes (ZMathMatrix, ZMathPoint, ZMathVector): real maths.
// A matrix holds 16 values row by row (Data()(4*r + c) is row r, column c) and maps column
// vectors: p' = M * p, with the translation in column 3 (Data()(3), (7), (11)).
// A.MultiplyBy(B) makes A the transform "A, then B" (A := B * A): a local transform multiplied
// by its parent's transform to global gives the transform to global.
using System;

namespace interop.ValvaVik
{
    public class ZMathMatrix : IZMathMatrix
    {
        internal readonly double[] m = new double[16];

        public ZMathMatrix() { m[0] = m[5] = m[10] = m[15] = 1.0; }

        public ZMathMatrix(double[] values)
        {
            if (values == null || values.Length < 16) throw new ArgumentException("A matrix needs 16 values.");
            Array.Copy(values, m, 16);
        }

        public static ZMathMatrix FromObject(object data)
        {
            if (data is ZMathMatrix zm) return zm.Copy();
            if (data is IZMathMatrix im) return new ZMathMatrix(ToDoubles(im.Data));
            return new ZMathMatrix(ToDoubles(data));
        }

        internal static double[] ToDoubles(object data)
        {
            if (data is double[] d) return d;
            if (data is Array a)
            {
                var r = new double[a.Length];
                int i = 0;
                foreach (object o in a) r[i++] = Convert.ToDouble(o);
                return r;
            }
            throw new ArgumentException("Expected an array of numbers.");
        }

        public ZMathMatrix Copy() => new ZMathMatrix(m);

        public double this[int r, int c]
        {
            get => m[4 * r + c];
            set => m[4 * r + c] = value;
        }

        public object Data => (double[])m.Clone();

        public void GetTranslation(ref double x, ref double y, ref double z)
        {
            x = m[3]; y = m[7]; z = m[11];
        }

        public void SetTranslation(double x, double y, double z)
        {
            m[3] = x; m[7] = y; m[11] = z;
        }

        public void MultiplyBy(IZMathMatrix matrix)
        {
            double[] b = ToDoubles(matrix.Data);
            double[] r = Multiply(b, m);
            Array.Copy(r, m, 16);
        }

        /// <summary>a * b (row-major 4x4).</summary>
        public static double[] Multiply(double[] a, double[] b)
        {
            var r = new double[16];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                {
                    double s = 0;
                    for (int k = 0; k < 4; k++) s += a[4 * i + k] * b[4 * k + j];
                    r[4 * i + j] = s;
                }
            return r;
        }

        public void TransformPoint(ref double x, ref double y, ref double z)
        {
            double nx = m[0] * x + m[1] * y + m[2] * z + m[3];
            double ny = m[4] * x + m[5] * y + m[6] * z + m[7];
            double nz = m[8] * x + m[9] * y + m[10] * z + m[11];
            x = nx; y = ny; z = nz;
        }

        public void TransformVector(ref double x, ref double y, ref double z)
        {
            double nx = m[0] * x + m[1] * y + m[2] * z;
            double ny = m[4] * x + m[5] * y + m[6] * z;
            double nz = m[8] * x + m[9] * y + m[10] * z;
            x = nx; y = ny; z = nz;
        }

        /// <summary>Inverse of a rigid (rotation + translation) or general affine transform.</summary>
        public ZMathMatrix Inverse()
        {
            double[] a = m;
            double det3 = a[0] * (a[5] * a[10] - a[6] * a[9]) - a[1] * (a[4] * a[10] - a[6] * a[8]) + a[2] * (a[4] * a[9] - a[5] * a[8]);
            if (Math.Abs(det3) < 1e-15) throw new InvalidOperationException("The matrix cannot be inverted.");
            var r = new ZMathMatrix();
            r[0, 0] = (a[5] * a[10] - a[6] * a[9]) / det3;
            r[0, 1] = (a[2] * a[9] - a[1] * a[10]) / det3;
            r[0, 2] = (a[1] * a[6] - a[2] * a[5]) / det3;
            r[1, 0] = (a[6] * a[8] - a[4] * a[10]) / det3;
            r[1, 1] = (a[0] * a[10] - a[2] * a[8]) / det3;
            r[1, 2] = (a[2] * a[4] - a[0] * a[6]) / det3;
            r[2, 0] = (a[4] * a[9] - a[5] * a[8]) / det3;
            r[2, 1] = (a[1] * a[8] - a[0] * a[9]) / det3;
            r[2, 2] = (a[0] * a[5] - a[1] * a[4]) / det3;
            double tx = a[3], ty = a[7], tz = a[11];
            r[0, 3] = -(r[0, 0] * tx + r[0, 1] * ty + r[0, 2] * tz);
            r[1, 3] = -(r[1, 0] * tx + r[1, 1] * ty + r[1, 2] * tz);
            r[2, 3] = -(r[2, 0] * tx + r[2, 1] * ty + r[2, 2] * tz);
            return r;
        }
    }

    public class ZMathPoint : IZMathPoint
    {
        public ZMathPoint() { }
        public ZMathPoint(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public object Data => new double[] { X, Y, Z };

        public void TransformBy(IZMathMatrix matrix)
        {
            double x = X, y = Y, z = Z;
            ZMathMatrix.FromObject(matrix).TransformPoint(ref x, ref y, ref z);
            X = x; Y = y; Z = z;
        }
    }

    public class ZMathVector : IZMathVector
    {
        public ZMathVector() { }
        public ZMathVector(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public object Data => new double[] { X, Y, Z };

        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);

        public void SetPosition(double x, double y, double z) { X = x; Y = y; Z = z; }

        /// <summary>The vector from point 1 to point 2, given as (x1, x2, y1, y2, z1, z2).</summary>
        public void SetPositionFromPoints(double x1, double x2, double y1, double y2, double z1, double z2)
        {
            X = x2 - x1; Y = y2 - y1; Z = z2 - z1;
        }

        /// <summary>Moves this position along the direction of v by distance d.</summary>
        public void MoveAlongVector(IZMathVector v, double d)
        {
            double len = Math.Sqrt(v.X * v.X + v.Y * v.Y + v.Z * v.Z);
            if (len < 1e-15) return;
            X += v.X / len * d; Y += v.Y / len * d; Z += v.Z / len * d;
        }

        public void TransformBy(IZMathMatrix matrix)
        {
            double x = X, y = Y, z = Z;
            ZMathMatrix.FromObject(matrix).TransformVector(ref x, ref y, ref z);
            X = x; Y = y; Z = z;
        }
    }
}
