/*
 * Describes one required 2D part. CreateResult looks parts up by Id and compares their Material
 * with the sheet's, and it uses QuantityRequired for labels and for leftover counts. Sizes,
 * material and grain are fixed at construction, and only the required count can change later.
 * Equality and hashing use Id alone.
 */
namespace Calronia.Optimize
{
    using System;
    using System.Diagnostics;

    [DebuggerDisplay("{ToString()}")]
    public class Part2D : IEquatable<Part2D>
    {

        // Parameters
        private int m_Id;
        private string m_PartName;
        private decimal m_Length;
        private decimal m_Width;
        private decimal m_Thickness;
        private string m_Material;
        private int m_Grain;
        private int m_QuantityRequired;

        /// <summary>
        /// Arguments are stored without checks; the order of assignment makes no difference, since
        /// each field is set once.
        /// </summary>
        public Part2D(int Id,
                            string partName,
                            decimal length,
                            decimal width,
                            decimal thickness,
                            string material,
                            int grain,
                            int quantityRequired)
        {
            m_PartName = partName;
            m_Length = length;
            m_Width = width;
            m_Thickness = thickness;
            m_Material = material;
            m_Grain = grain;
            m_QuantityRequired = quantityRequired;
            m_Id = Id;
        }

        public override string ToString()
        {
            return String.Format("ID: {0} {1} {2}x{3}mm [{4}]",
                Id,
                PartName,
                Length,
                Width,
                QuantityRequired);
        }

        // Getter / Setter

        public int Id => this.m_Id;

        public string PartName => this.m_PartName;

        /// <summary>
        /// Rounded to two places on each read with half-to-even rounding, e.g. 450.335 reads back
        /// as 450.34.
        /// </summary>
        public decimal Length => decimal.Round(m_Length, 2);

        public decimal Width => decimal.Round(m_Width, 2);

        public decimal Thickness => decimal.Round(m_Thickness, 2);

        public int QuantityRequired => this.m_QuantityRequired;

        public string Material => this.m_Material;

        public int Grain => this.m_Grain;

        // Methods

        public void RaiseQuantityRequired(int QuantityRequired)
        {
            m_QuantityRequired = m_QuantityRequired + QuantityRequired;
        }

        //Class overrides 

        public override bool Equals(object obj)
        {
            // If the passed object is null, return False;
            if (obj == null) return false;

            Part2D part = obj as Part2D;

            if (part == null)
                return false;
            return this.Equals(part);
        }

        public override int GetHashCode()
        {
            // Returns the id so the hash matches Equals.
            return this.Id;
        }

        public bool Equals(Part2D other)
        {
            if (other == null) return false;

            // Compares ids only; a null argument gives false.
            return this.Id.Equals(other.Id);
        }
    }
}
