using System.Collections;

namespace Calronia.Optimize
{
    /// <summary>
    /// One part placed on a sheet, with the quantity placed there. Equality and hashing depend only
    /// on Part.Id.
    /// </summary>
    [System.Diagnostics.DebuggerDisplay("{ToString()}")]
    public class OptimizePart2D : IEnumerable
    {
        #region Private Members

        private Part2D m_Part;

        private int m_OptimizeQuantity;

        #endregion

        #region Constructors

        /// <summary>
        /// Leaves Part null, so ToString, Equals, GetHashCode and the forwarding properties throw
        /// until a part is set.
        /// </summary>
        public OptimizePart2D()
        {
        }

        public OptimizePart2D(Part2D part, int quantity)
            : this()
        {
            m_Part = part;
            m_OptimizeQuantity = quantity;

        }

        #endregion

        #region Methods

        /// <summary>
        /// Displayed as a string that is shown in DynamicSheet
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // Shows the placed quantity against the required quantity, e.g. [3/5].
            return string.Format("ID: {0} {1} {2}x{3}mm [{4}/{5}]", m_Part.Id, m_Part.PartName, m_Part.Length, m_Part.Width, m_OptimizeQuantity, m_Part.QuantityRequired);
        }

        #endregion

        #region Public members
        /// <summary>
        /// Part instance of the optimize part
        /// </summary>
        public Part2D Part
        {
            get { return m_Part; }
        }

        /// <summary>
        /// Optimized quantity of the respective part
        /// </summary>
        public int OptimizeQuantity
        {
            get { return m_OptimizeQuantity; }
            set { m_OptimizeQuantity = value; }
        }

        /// <summary>
        /// Required quantity of the respective part
        /// </summary>
        public int RequiredQuantity
        {
            get { return Part.QuantityRequired; }
        }

        /// <summary>
        /// Names of the part, e.g. to search
        /// </summary>
        public string PartName
        {
            get { return Part.PartName; }
        }

        /// <summary>
        /// Material of the part, e.g. to search
        /// </summary>
        public string Material
        {
            get { return Part.Material; }
        }

        #endregion

        #region Override methods

        /// <summary>
        /// Check if the OptimizePart ID is the same as the OptimizePart2D ID.
        /// </summary>
        /// <param name="obj"></param>
        /// <returns>True or False</returns>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            OptimizePart2D optimizePart = obj as OptimizePart2D;
            if (optimizePart == null)
            {
                return false;
            }
            else
            {
                // Calls the typed overload, which compares only part ids.
                return Equals(optimizePart);
            }
        }

        /// <summary>
        /// Return the ID's hash code.
        /// </summary>
        /// <returns>UID's hash code.</returns>
        public override int GetHashCode()
        {
            // Uses the part id as the hash, which stays consistent with Equals comparing only ids.
            return Part.Id;
        }

        /// <summary>
        /// Check if the OptimizePart ID is the same as the OptimizePart2D ID.
        /// </summary>
        /// <param name="other"></param>
        /// <returns>True or False</returns>
        public bool Equals(OptimizePart2D other)
        {
            // Two entries for the same part with different quantities compare as equal.
            return other != null && Part.Id.Equals(other.Part.Id);
        }

        #endregion

        #region IEnumerable Members

        public IEnumerator GetEnumerator()
        {
            return new[] { this }.GetEnumerator();
        }

        #endregion
    }
}
