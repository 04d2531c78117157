/*
 * Collects Sheet2D results in the order they are added and labels the whole collection by the
 * material of its first sheet. Result2D reads the List property when summarizing and forwards its
 * own enumeration here.
 */
using System.Collections;
using System.Collections.Generic;

namespace Calronia.Optimize
{
    /// <summary>
    /// List of possible optimized solution based on raw material
    /// </summary>
    public class OptimizeSheetList2D : IEnumerable
    {
        #region Private members

        private List<Sheet2D> m_SheetList;
        
        #endregion

        #region Constructors

        public OptimizeSheetList2D()
        {
            m_SheetList = new List<Sheet2D>(); 
        }

        #endregion

        #region Methods

        public void Add(Sheet2D sheet)
        {
            m_SheetList.Add(sheet);
        }

        public override string ToString()
        {
            return Material;
        }

        #endregion

        #region Public members, Properties

        /// <summary>
        /// Material name of the reference of the sheet list
        /// </summary>
        public string Material
        {
            // Reads sheet 0 only, so an empty list gives string.Empty; ToString returns this same
            // value.
            get { return (m_SheetList.Count > 0) ? m_SheetList[0].RawMaterial.Material : string.Empty; }
        }

        public List<Sheet2D> List
        {
            get { return m_SheetList; }
        }

        #endregion

        #region IEnumerable Members

        public IEnumerator GetEnumerator()
        {
            return m_SheetList.GetEnumerator();
        }

        #endregion
    }
}
