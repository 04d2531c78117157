/*
 * Pairs a Part1D with the number of its copies placed by an optimization. Equals and GetHashCode
 * use only the part's id, so two entries for the same part are equal whatever their quantities.
 */
namespace Calronia.Optimize
{
    using System;

    public class OptimizePart1D
    {
        private Part1D m_Part;
        private int m_OptimizeQuantity;

        // Constructors
        public OptimizePart1D()
        {
        }

        public OptimizePart1D(Part1D part, int quantity) : this()
        {
            m_Part = part;
            m_OptimizeQuantity = quantity;
        }

        // Methods
        public override string ToString()
        {
            // The second size is always shown as 0, e.g. "ID: 7 Rail 1200x0mm [3/5]" when 3 of 5
            // required copies are placed.
            return String.Format("ID: {0} {1} {2}x{3}mm [{4}/{5}]",
                m_Part.Id,
                m_Part.PartName,
                m_Part.Length,
                0,
                m_OptimizeQuantity,
                m_Part.QuantityRequired);
        }

        // Properties

        public Part1D Part => this.m_Part;

        public int OptimizeQuantity
        {
            get { return m_OptimizeQuantity; }
            set { m_OptimizeQuantity = value; }
        }

        /// <summary>
        /// These pass-throughs, like ToString and GetHashCode, need m_Part. After the parameterless
        /// constructor it is null, so they throw NullReferenceException.
        /// </summary>
        public int RequiredQuantity => this.Part.QuantityRequired;

        public string PartName => this.Part.PartName;

        public string Material => this.Part.Material;

        //Class overrides

        public override bool Equals(Object obj)
        {
            // If the passed object is null, return False;
            if (obj == null) return false;

            OptimizePart1D part = obj as OptimizePart1D;

            if (part == null)
                return false;
            return this.Equals(part);
        }

        public override int GetHashCode()
        {
            return m_Part.Id;
        }

        public bool Equals(OptimizePart1D other)
        {
            if (other == null) return false;

            // Compares ids only; a null argument gives false rather than an exception.
            return m_Part.Id.Equals(other.Part.Id);
        }

        
    }

}
