/*
 * Pairs a Part2D with a copy count. In CreateResult this count is raised as placed copies are
 * found, and for leftovers it holds the number still missing. Equality and hashing use only the
 * part's id, so List.Find and Equals treat entries for the same part as one, whatever their
 * counts.
 */
namespace Calronia.Optimize
{
    using System;
    using System.Diagnostics;

    [DebuggerDisplay("{ToString()}")]
    public class OptimizePart2D
    {
        private Part2D m_Part;
        private int m_OptimizeQuantity;

        // Constructors
        public OptimizePart2D()
        {
        }

        public OptimizePart2D(Part2D part, int quantity) : this()
        {
            m_Part = part;
            m_OptimizeQuantity = quantity;
        }

        // Methods
        public override string ToString()
        {
            // The bracket shows QuantityRequired, not OptimizeQuantity, e.g. "ID: 4 Door 600x400mm
            // [2]"; the debugger display uses this text.
            return String.Format("ID: {0} {1} {2}x{3}mm [{4}]",
                m_Part.Id,
                m_Part.PartName,
                m_Part.Length,
                m_Part.Width,
                m_Part.QuantityRequired);
        }

        // Properties

        public Part2D Part => this.m_Part;

        /// <summary>
        /// Settable so that CreateResult can raise the count by one for each further placed copy.
        /// </summary>
        public int OptimizeQuantity
        {
            get { return m_OptimizeQuantity; }
            set { m_OptimizeQuantity = value; }
        }

        public int RequiredQuantity => this.Part.QuantityRequired;

        public string PartName => this.Part.PartName;

        public string Material => this.Part.Material;

        //Class overrides

        public override bool Equals(Object obj)
        {
            // If the passed object is null, return False;
            if (obj == null) return false;

            OptimizePart2D part = obj as OptimizePart2D;

            if (part == null)
                return false;
            return this.Equals(part);
        }

        public override int GetHashCode()
        {
            // Hash is the part id, in line with Equals; it throws if m_Part is null.
            return m_Part.Id;
        }

        public bool Equals(OptimizePart2D other)
        {
            if (other == null) return false;

            return m_Part.Id.Equals(other.Part.Id);
        }
    }
}
