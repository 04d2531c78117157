/*
 * Holds RawMaterial entries in the order they are added. The List property exposes the same
 * backing list, and enumeration walks it directly.
 */
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;

namespace Calronia.Optimize
{
    /// <summary>
    /// List of raw material
    /// </summary>
    [DebuggerDisplay("{ToString()}")]
    public class RawMaterialList : IEnumerable
    {
        #region Private members

        private List<RawMaterial> m_RawMaterialList;

        #endregion

        #region Constructors

        public RawMaterialList()
        {
            m_RawMaterialList = new List<RawMaterial>();
        }

        #endregion

        #region Methods

        public void Add(RawMaterial rawMaterial)
        {
            m_RawMaterialList.Add(rawMaterial);
        }

        #endregion

        #region Public members

        /// <summary>
        /// Hands out the backing list itself, so whatever callers change in it is also what
        /// GetEnumerator yields.
        /// </summary>
        public List<RawMaterial> List
        {
            get { return m_RawMaterialList; }
        }

        #endregion

        #region IEnumerable Members

        public IEnumerator GetEnumerator()
        {
            return m_RawMaterialList.GetEnumerator();
        }

        #endregion

    }

}
