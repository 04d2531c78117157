/*
 * Wraps a growable list of OptimizePart2D entries that starts empty. Add appends to it, the List
 * property exposes it, and enumeration walks it in insertion order.
 */
using System.Collections;
using System.Collections.Generic;

namespace Calronia.Optimize
{
    /// <summary>
    /// List of optimize parts
    /// </summary>
    public class OptimizePartList2D : IEnumerable
    {
        #region Private members

        private List<OptimizePart2D> m_OptimizePartList;

        #endregion

        #region Constructors

        public OptimizePartList2D()
        {
            m_OptimizePartList = new List<OptimizePart2D>();
        }

        #endregion

        #region Methods

        public void Add(OptimizePart2D optimizePart)
        {
            m_OptimizePartList.Add(optimizePart);
        }

        #endregion

        #region Public members

        /// <summary>
        /// Returns the backing list itself, so any change made through it is seen by Add and
        /// GetEnumerator.
        /// </summary>
        public List<OptimizePart2D> List
        {
            get { return m_OptimizePartList; }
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
