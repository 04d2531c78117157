/*
 * Wrapper over List<Part2D>. CreateResult enumerates it for the leftover check and searches List
 * by id for each placed piece. Count and List read the backing list directly, so changes made
 * through List are seen everywhere.
 */
namespace Calronia.Optimize
{
    using System.Collections.Generic;
    using System.Diagnostics;

    [DebuggerDisplay("{ToString()}")]
    public class PartList2D : System.Collections.IEnumerable
    {
        List<Part2D> m_PartList;

        // Constructors
        public PartList2D()
        {
            this.m_PartList = new List<Part2D>();
        }

        public void Add(Part2D part)
        {
            m_PartList.Add(part);
        }

        public System.Collections.IEnumerator GetEnumerator()
        {
            return m_PartList.GetEnumerator();
        }

        public int Count
        {
            get
            {
                return m_PartList.Count;
            }
        }

        // Properties
        public List<Part2D> List
        {
            get { return m_PartList; }
        }


    }
}
