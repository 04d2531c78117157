/*
 * Holds the result for one bar: the raw material it is cut from, the parts placed on it, its
 * covered surface, a layout bitmap and a cutting length. All of these are set once through the
 * constructor and read back through getter-only properties. Rounding happens only when a value is
 * read, so the fields keep full precision.
 */
namespace Calronia.Optimize
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Drawing;

    public class Bar1D
    {
        // RawMaterial
        private RawMaterial m_RawMaterial;
        // Parts inside
        private OptimizePartList1D m_OptimizePartList;
        private double m_SurfaceCovered;
        // Sheet graphics
        private System.Drawing.Bitmap m_layout;
        private double m_CuttingLength;

        // Constructors
        public Bar1D()
        {
        }

        public Bar1D(RawMaterial rawMaterial, 
                     OptimizePartList1D OptimizePartList,
                     double surfaceCovered,
                     System.Drawing.Bitmap layout, 
                     double cuttingLength) : this()
        {
            this.m_RawMaterial = rawMaterial;
            this.m_SurfaceCovered = surfaceCovered;
            this.m_layout = layout;
            this.m_OptimizePartList = OptimizePartList;
            this.m_CuttingLength = cuttingLength;
        }

        public override string ToString()
        {
            // Needs m_RawMaterial to be set; after the parameterless constructor it is null, and
            // this method, like Dimension, throws NullReferenceException.
            return String.Format("[{0}] {1}", this.m_RawMaterial.Id, this.m_RawMaterial.ToString());
        }

        // Properties
        public OptimizePartList1D OptimizePartList
        {
            get { return m_OptimizePartList; }
        }

        public RawMaterial RawMaterial
        {
            get { return m_RawMaterial; }
        }

        public string Dimension
        {
            // The "0" format rounds each size to a whole number, e.g. 2000.4, 100.6 and 5 give
            // "2000x101x5mm".
            get { return String.Format("{0:0}x{1:0}x{2:0}mm", m_RawMaterial.Length, m_RawMaterial.Width, m_RawMaterial.Thickness); }
        }

        public double SurfaceCovered
        {
            // Rounds on each read, e.g. a stored 0.87654 reads back as 0.88.
            get { return Math.Round(this.m_SurfaceCovered, 2); }
        }

        public System.Drawing.Bitmap Layout
        {
            get { return m_layout; }
        }

        public double CuttingLength
        {
            get
            {
                // The stored value is divided by 100 and then rounded to two places, e.g. 123456
                // reads back as 1234.56.
                return Math.Round(this.m_CuttingLength / 100, 2);
            }
        }
    }
}
