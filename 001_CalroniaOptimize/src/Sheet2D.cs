using System;
using System.Drawing;
using System.Collections;
using interop.belvonor;

namespace Calronia.Optimize
{
    /// <summary>
    /// Instance of raw material that is optimized and his related parts
    /// </summary>
    public class Sheet2D : IEnumerable
    {
        #region Private members

        /// <summary>
        /// One sheet of stock with the parts cut from it, coverage, cutting length and a drawn
        /// layout.
        /// </summary>
        private RawMaterial m_RawMaterial;
        private OptimizePartList2D m_OptimizePartList;
        private Bitmap m_layout;
        private double m_SurfaceCovered;
        private double m_CuttingLength;

        #endregion

        #region Constructors

        /// <summary>
        /// Leaves the part list null, so Add and GetEnumerator throw on an instance made this way.
        /// </summary>
        public Sheet2D()
        {
        }

        public Sheet2D(RawMaterial rawMaterial, OptimizePartList2D OptimizePartList, double surfaceCovered, Bitmap layout, double cuttingLength)
            : this()
        {
            m_RawMaterial = rawMaterial;
            m_SurfaceCovered = surfaceCovered;
            m_layout = layout;
            m_OptimizePartList = OptimizePartList;
            m_CuttingLength = cuttingLength;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Displayed as a string that is shown in DynamicSheet
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return string.Format("[{0}] {1}", m_RawMaterial.Id, m_RawMaterial.ToString());
        }

        #endregion

        #region Public members

        /// <summary>
        /// Optimized parts for specific raw material
        /// </summary>
        public OptimizePartList2D OptimizePartList
        {
            get { return m_OptimizePartList; }
        }

        /// <summary>
        /// Raw material of the optimized  
        /// </summary>
        public RawMaterial RawMaterial
        {
            get { return m_RawMaterial; }
        }

        public string Dimension
        {
            // The "0" format rounds each size to whole millimetres for display.
            get { return string.Format("{0:0}x{1:0}x{2:0}mm",m_RawMaterial.Length, m_RawMaterial.Width, m_RawMaterial.Thickness); }
        }

        /// <summary>
        /// Surface that is covered with parts in %
        /// </summary>
        public double SurfaceCovered
        {
            // Coverage is a percentage, rounded to 2 decimals on read.
            get { return Math.Round(m_SurfaceCovered, 2); }
        }

        /// <summary>
        /// bitmap image of the process chart
        /// </summary>
        public Bitmap Layout
        {
            get { return m_layout; }
        }

        /// <summary>
        /// Sum of Cutting length after optimized 
        /// </summary>
        public double CuttingLength
        {
            // The stored value is divided by 1000 before rounding, e.g. 12340 becomes 12.34.
            // Callers that add these values up are adding the divided figures.
            get { return Math.Round(m_CuttingLength / 1000, 2); }
        }

        public void Add(OptimizePart2D optimizePart)
        {
            m_OptimizePartList.Add(optimizePart);
        }

        #endregion

        #region IEnumerable Members

        public IEnumerator GetEnumerator()
        {
            return m_OptimizePartList.GetEnumerator();
        }

        #endregion

    }
}
