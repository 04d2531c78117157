/*
 * Thin wrapper over a List<OptimizePart1D> that keeps insertion order and allows duplicates. List
 * returns the backing list itself, so callers can search or change it directly.
 */
namespace Calronia.Optimize
{
    using System.Collections.Generic;

    public class OptimizePartList1D : System.Collections.IEnumerable
    {
        List<OptimizePart1D> m_OptimizePartList;

        // Constructors
        public OptimizePartList1D()
        {
            this.m_OptimizePartList = new List<OptimizePart1D>();
        }

        public void Add(OptimizePart1D optimizePart)
        {
            m_OptimizePartList.Add(optimizePart);
        }

        public System.Collections.IEnumerator GetEnumerator()
        {
            return m_OptimizePartList.GetEnumerator();
        }

        // Properties
        public List<OptimizePart1D> List
        {
            get { return m_OptimizePartList; }
        }


    }
}
