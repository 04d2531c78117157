// Stand-in for the host helper library ICAOCommon: vectors, 4x4 matrices, transforms, shape
// frames, unit conversion and scene helpers, as real maths over the host stand-in's scene.
// Matrices map column vectors (p' = M * p) with the translation in column 3, like the host's
// ZMathMatrix; A.MultiplySelfByMatrix(B) makes A "A, then B" (A := B * A). Angles are degrees;
// lengths millimetres, like the automation objects the parts combine these with.
using System;
using System.Runtime.CompilerServices;
using HostScene;
using interop.ValvaVik;

namespace ICAOCommon
{
    public enum EyeMathAxisConstants { eyeXAxis = 1, eyeYAxis = 2, eyeZAxis = 3 }

    public enum EyeCIPositionAndAxisDirection { ICAxisDirectionX = 1, ICAxisDirectionY = 2, ICAxisDirectionZ = 3 }

    public class ICVector4d
    {
        /// <summary>How two vectors lie; the files use several spellings of each value.</summary>
        public enum ICColinearStatus
        {
            kNotColinear = 0,
            kPositiveColinear = 1,
            kNegativeColinear = 2,
            CInvalid = 3,
            ICNotColinear = kNotColinear,
            ICSameDirection = kPositiveColinear,
            ICVect_Same = kPositiveColinear,
            ICCVectorsSameDirColinear = kPositiveColinear,
            ICOppositeDirection = kNegativeColinear,
            ICCVectorsOppositeColinear = kNegativeColinear,
            ICCS_OPPOSITE_DIRECTION = kNegativeColinear,
            // used where opposite normals are expected
            egcsColinear = kNegativeColinear
        }

        public ICVector4d() { }
        public ICVector4d(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public double W { get; set; } = 1;

        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);

        public void SetPosition(double x, double y, double z) { X = x; Y = y; Z = z; }
        public void GetPosition(ref double x, ref double y, ref double z) { x = X; y = Y; z = Z; }

        public void Normalize()
        {
            double l = Length;
            if (l < 1e-15) return;
            X /= l; Y /= l; Z /= l;
        }

        public void SubtractVector(ICVector4d v) { X -= v.X; Y -= v.Y; Z -= v.Z; }

        /// <summary>Moves this point along the direction of v by distance d.</summary>
        public void MoveAlongVector(ICVector4d v, double d)
        {
            double l = v.Length;
            if (l < 1e-15) return;
            X += v.X / l * d; Y += v.Y / l * d; Z += v.Z / l * d;
        }

        public double Dot(ICVector4d v) => X * v.X + Y * v.Y + Z * v.Z;
        public ICVector4d Cross(ICVector4d v) => new ICVector4d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);

        /// <summary>The angle to v in degrees (0 to 180).</summary>
        public double AngleBetween(ICVector4d v)
        {
            double l = Length * v.Length;
            if (l < 1e-15) return 0;
            return Math.Acos(Math.Max(-1, Math.Min(1, Dot(v) / l))) * 180 / Math.PI;
        }

        public ICColinearStatus GetColinearStatus(ICVector4d v)
        {
            double l = Length * v.Length;
            if (l < 1e-15) return ICColinearStatus.CInvalid;
            double c = Dot(v) / l;
            if (c > 1 - 1e-9) return ICColinearStatus.kPositiveColinear;
            if (c < -1 + 1e-9) return ICColinearStatus.kNegativeColinear;
            return ICColinearStatus.kNotColinear;
        }

        public void RotateAboutArbitraryAxis(ICVector4d axis, double degrees)
        {
            var m = new ICMatrix4d();
            m.SetRotationAboutArbitraryAxis(axis, degrees);
            var r = m.MultiplyByVector(this);
            X = r.X; Y = r.Y; Z = r.Z;
        }

        /// <summary>Rotates about a main axis (1 x, 2 y, 3 z) by degrees.</summary>
        public void Rotate(object axis, double degrees)
        {
            var m = new ICMatrix4d();
            m.SetRotation(Convert.ToInt32(axis), degrees);
            var r = m.MultiplyByVector(this);
            X = r.X; Y = r.Y; Z = r.Z;
        }

        public ICVector4d Copy() => new ICVector4d(X, Y, Z);
        public override string ToString() => X + " " + Y + " " + Z;
    }

    public class ICMatrix4d
    {
        private double[] m = Identity();

        private static double[] Identity() => new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };

        public ICMatrix4d() { }
        public ICMatrix4d(double[] values) { m = (double[])values.Clone(); }

        /// <summary>Tolerance of IsMatrixEqual.</summary>
        public double Epsilon { get; set; } = 1e-6;

        /// <summary>Entry at row r, column c: Value(r, c).</summary>
        [IndexerName("Value")]
        public double this[int r, int c]
        {
            get => m[4 * r + c];
            set => m[4 * r + c] = value;
        }

        public double[] ToArray() => (double[])m.Clone();

        public void Zero() { m = new double[16]; }
        public void SetIdentity() { m = Identity(); }

        public void SetTranslation(double x, double y, double z, bool add = false)
        {
            if (add) { m[3] += x; m[7] += y; m[11] += z; }
            else { m[3] = x; m[7] = y; m[11] = z; }
        }

        public void GetTranslation(ref double x, ref double y, ref double z) { x = m[3]; y = m[7]; z = m[11]; }

        private void SetRotationPart(double[] r)
        {
            for (int i = 0; i < 3; i++) for (int j = 0; j < 3; j++) m[4 * i + j] = r[4 * i + j];
            m[12] = m[13] = m[14] = 0; m[15] = 1;
        }

        /// <summary>Rotates about a main axis (1 x, 2 y, 3 z) by degrees: with combine (the
        /// default) the turn follows the rotation the matrix has, else it replaces it. The
        /// translation stays.</summary>
        public void SetRotation(int axis, double degrees, bool combine = true)
        {
            var a = new ICVector4d(axis == 1 ? 1 : 0, axis == 2 ? 1 : 0, axis == 3 ? 1 : 0);
            SetRotationAboutArbitraryAxis(a, degrees, combine);
        }

        /// <summary>Rotates about an axis through the origin by degrees: with combine (the
        /// default) the turn follows the rotation the matrix has, else it replaces it. The
        /// translation stays.</summary>
        public void SetRotationAboutArbitraryAxis(ICVector4d axis, double degrees, bool combine = true)
        {
            var r = (double[])Component.AxisAngleMatrix(axis.X, axis.Y, axis.Z, degrees).Data;
            if (combine)
            {
                var cur = (double[])m.Clone();
                cur[3] = cur[7] = cur[11] = 0;
                r = Mul(r, cur);
            }
            SetRotationPart(r);
        }

        /// <summary>The rigid transform taking point p1 to p2 and direction v1 to v2.</summary>
        public void SetRotationFromPtAndVecToPtAndVec(ICVector4d p1, ICVector4d v1, ICVector4d p2, ICVector4d v2)
        {
            var a = v1.Copy(); a.Normalize();
            var b = v2.Copy(); b.Normalize();
            var axis = a.Cross(b);
            double angle = a.AngleBetween(b);
            if (axis.Length < 1e-12)
            {
                if (angle > 90)
                {
                    // opposite: turn 180 degrees about any axis normal to a
                    axis = Math.Abs(a.X) < 0.9 ? a.Cross(new ICVector4d(1, 0, 0)) : a.Cross(new ICVector4d(0, 1, 0));
                    angle = 180;
                }
                else { axis = new ICVector4d(0, 0, 1); angle = 0; }
            }
            m = Identity();
            SetRotationAboutArbitraryAxis(axis, angle, false);
            var rp = MultiplyByVector(p1);
            SetTranslation(p2.X - rp.X, p2.Y - rp.Y, p2.Z - rp.Z);
        }

        /// <summary>Axis (unit) and angle (degrees) of the rotation.</summary>
        public void GetAxisAndAngle(ref double x, ref double y, ref double z, ref double angle)
        {
            Component.MatrixAxisAngle(new ZMathMatrix(m), out x, out y, out z, out angle);
        }

        public void GetVectorAxisAndAngle(ref ICVector4d axis, ref double angle)
        {
            double x = 0, y = 0, z = 0;
            GetAxisAndAngle(ref x, ref y, ref z, ref angle);
            if (axis == null) axis = new ICVector4d();
            axis.SetPosition(x, y, z);
        }

        private static double[] Mul(double[] a, double[] b) => ZMathMatrix.Multiply(a, b);

        /// <summary>This, then matrix (this := matrix * this).</summary>
        public void MultiplySelfByMatrix(ICMatrix4d matrix) { m = Mul(matrix.m, m); }

        /// <summary>This, then matrix, as a new matrix.</summary>
        public ICMatrix4d MultiplyByMatrix(ICMatrix4d matrix) => new ICMatrix4d(Mul(matrix.m, m)) { Epsilon = Epsilon };

        public ICVector4d MultiplyByPoint(ICVector4d p) =>
            new ICVector4d(m[0] * p.X + m[1] * p.Y + m[2] * p.Z + m[3], m[4] * p.X + m[5] * p.Y + m[6] * p.Z + m[7], m[8] * p.X + m[9] * p.Y + m[10] * p.Z + m[11]);

        public ICVector4d MultiplyByVector(ICVector4d v) =>
            new ICVector4d(m[0] * v.X + m[1] * v.Y + m[2] * v.Z, m[4] * v.X + m[5] * v.Y + m[6] * v.Z, m[8] * v.X + m[9] * v.Y + m[10] * v.Z);

        public void Invert() { m = (double[])new ZMathMatrix(m).Inverse().Data; }

        public bool IsMatrixEqual(ICMatrix4d other)
        {
            for (int i = 0; i < 16; i++) if (Math.Abs(m[i] - other.m[i]) > Epsilon) return false;
            return true;
        }

        public ICMatrix4d Copy() => new ICMatrix4d(m) { Epsilon = Epsilon };
    }

    /// <summary>A frame: a position and a rotation (axis and angle in degrees).</summary>
    public class ICTransform
    {
        private ICMatrix4d m = new ICMatrix4d();

        public ICMatrix4d Matrix { get => m.Copy(); set => m = value.Copy(); }

        public void SetPosition(double x, double y, double z) => m.SetTranslation(x, y, z);
        public void GetPosition(ref double x, ref double y, ref double z) => m.GetTranslation(ref x, ref y, ref z);
        public void SetRotation(double x, double y, double z, double angle) => m.SetRotationAboutArbitraryAxis(new ICVector4d(x, y, z), angle, false);
        public void GetRotation(ref double x, ref double y, ref double z, ref double angle) => m.GetAxisAndAngle(ref x, ref y, ref z, ref angle);

        /// <summary>The frame's axis (1 x, 2 y, 3 z) in the parent frame.</summary>
        public ICVector4d AxisVector(object axis)
        {
            int a = Convert.ToInt32(axis);
            return m.MultiplyByVector(new ICVector4d(a == 1 ? 1 : 0, a == 2 ? 1 : 0, a == 3 ? 1 : 0));
        }

        /// <summary>Turns the frame about one of its own axes (1 x, 2 y, 3 z) by degrees.</summary>
        public void RotateAboutLocalAxis(object axis, double degrees)
        {
            var r = new ICMatrix4d();
            r.SetRotationAboutArbitraryAxis(AxisVector(axis), degrees);
            double x = 0, y = 0, z = 0;
            m.GetTranslation(ref x, ref y, ref z);
            m.SetTranslation(0, 0, 0);
            m.MultiplySelfByMatrix(r);
            m.SetTranslation(x, y, z);
        }

        public void InheritTransform(ICTransform t) { m = t.m.Copy(); }

        /// <summary>Moves the frame along its own axes.</summary>
        public void ShiftLocal(double x, double y, double z)
        {
            var d = m.MultiplyByVector(new ICVector4d(x, y, z));
            m.SetTranslation(d.X, d.Y, d.Z, true);
        }
    }

    /// <summary>A scene shape's frame relative to its parent, with the translation in millimetres
    /// like the other automation values.</summary>
    public class ICShape
    {
        private SceneElement element;

        /// <summary>The shape (a scene shape, tree shape or element).</summary>
        public object Shape
        {
            get => element?.Shape;
            set => element = SceneUtils.ElementOf(value);
        }

        public ICMatrix4d SizeboxToParentTransform
        {
            get
            {
                if (element == null) return new ICMatrix4d();
                var v = (double[])element.Position.Data;
                v[3] *= 1000; v[7] *= 1000; v[11] *= 1000;
                return new ICMatrix4d(v);
            }
        }
        public ICMatrix4d PositionTransform => SizeboxToParentTransform;
    }

    public class SceneUtils
    {
        public static SceneElement ElementOf(object o) =>
            o is SceneElement e ? e : o is HostScene.Shape s ? s.Element : o is TreeShape t ? t.Element : null;

        /// <summary>The parent shape: the scene's own shape (SystemID 0) for a top-level shape, Nothing for the scene's.</summary>
        public object GetShapeParent(object shape) => ElementOf(shape)?.Parent?.Shape;

        public void DeleteShape(object shape) => ElementOf(shape)?.Remove();
    }

    /// <summary>Length units; the files use several spellings of each.</summary>
    public class UnitUtils
    {
        public enum ICUnit
        {
            IC_UNIT_DISTANCE_CUSTOM_3 = 0,
            icuMeter = IC_UNIT_DISTANCE_CUSTOM_3,
            icuMillimeter = 1,
            eUNMillimeter = icuMillimeter,
            icuInch = 2,
            IC_UNIT_DISTANCE_FEET = 4,
            // The callers name these pairs for a conversion of host API lengths (metres) into the
            // millimetres they write out (eUNInch -> eUNMillimeter, ICUnitLinearMillimetres ->
            // ICUnitLinearDecimetres), so each spelling stands for the unit its callers convert.
            eUNInch = icuMeter,
            ICUnitLinearMillimetres = icuMeter,
            ICUnitLinearDecimetres = icuMillimeter
        }

        private static double Metres(ICUnit u)
        {
            switch (u)
            {
                case ICUnit.icuMillimeter: return 0.001;
                case ICUnit.icuInch: return 0.0254;
                case ICUnit.IC_UNIT_DISTANCE_FEET: return 0.3048;
                default: return 1;
            }
        }

        public double ConvertUnits(object page, double value, ICUnit from, ICUnit to) => value * Metres(from) / Metres(to);
    }
}
