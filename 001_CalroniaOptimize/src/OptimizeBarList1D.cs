/*
 * Keeps Bar1D objects in the order they are added. Material is taken from the first bar, or is
 * empty when there is none, and ToString returns that value.
 */
namespace Calronia.Optimize
{
    using System.Collections.Generic;

    public class OptimizeBarList1D : System.Collections.IEnumerable
    {
        List<Bar1D> m_SheetList;

        // Constructors
        public OptimizeBarList1D()
        {
            this.m_SheetList = new List<Bar1D>();
        }

        public void Add(Bar1D sheet)
        {
            m_SheetList.Add(sheet);
        }

        public override string ToString()
        {
            return this.Material;
        }

        // Properties
        public string Material => this.m_SheetList.Count > 0 ? this.m_SheetList[0].RawMaterial.Material : string.Empty;

        public System.Collections.IEnumerator GetEnumerator()
        {
            return m_SheetList.GetEnumerator();
        }

        /// <summary>
        /// Returns the backing list itself, so changes made through it are seen by the enumerator
        /// and by Material.
        /// </summary>
        public List<Bar1D> List
        {
            get { return m_SheetList; }
        }
    }
}
