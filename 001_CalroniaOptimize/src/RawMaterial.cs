using System.Diagnostics;
using Calronia.Optimize.Enumeration;

namespace Calronia.Optimize
{
    /// <summary>
    /// One stock item with its size, material, quantity and price. It has no setters, so its values
    /// are fixed once it is constructed.
    /// </summary>
    [DebuggerDisplay("{ToString()}")]
    public class RawMaterial
    {
        #region Private members

        private decimal m_Length;
        private decimal m_Width;
        private decimal m_Thickness;
        private string m_Material;
        private int m_Grain;
        private int m_Quantity = 0;
        private int m_Id;
        private int m_Priority;
        private decimal m_Price;
        private RawMaterialType m_RawMaterialType;

        #endregion

        #region Constructors

        public RawMaterial(int id, decimal length, decimal width, decimal thickness, string material, int grain,  int quantity, int priority, decimal price, RawMaterialType rawMaterialType)
        {
            m_Length = length;
            m_Width = width;
            m_Thickness = thickness;
            m_Material = material;
            m_Grain = grain;
            m_Quantity = quantity;
            m_Id = id;
            m_Priority= priority;
            m_Price = price;
            m_RawMaterialType = rawMaterialType;
        }

        #endregion

        #region Methods

        public override string ToString()
        {
            // Uses the current culture, so the decimal separator in the sizes follows the user's
            // locale.
            return string.Format(System.Globalization.CultureInfo.CurrentCulture, "{0} {1}x{2}x{3}mm", m_Material, m_Length, m_Width, m_Thickness);
        }

        #endregion

        #region Public Members

        /// <summary>
        /// Identification of the raw material
        /// </summary>
        public int Id
        {
            get { return m_Id; }
        }

        /// <summary>
        /// Material name
        /// </summary>
        public string Material
        {
            get { return m_Material; }
        }

        /// <summary>
        /// Length in mm (x-axis)
        /// </summary>
        public decimal Length
        {
            // The full precision is stored, but every read returns the value rounded to 2
            // decimals. Size and Costs use these rounded values.
            get { return decimal.Round(m_Length, 2); }
        }

        /// <summary>
        /// Width in mm (y-axis)
        /// </summary>
        public decimal Width
        {
            get { return decimal.Round(m_Width, 2); }
        }

        /// <summary>
        /// Thickness in mm (z-axis)
        /// </summary>
        public decimal Thickness
        {
            get { return decimal.Round(m_Thickness, 2); }
        }

        /// <summary>
        /// Grain direction
        /// </summary>
        public int Grain
        {
            get { return m_Grain; }
        }

        /// <summary>
        /// Quantity of same raw material (e.g. sheeting 1250x2500mm: 10 Pieces available, 2 Pieces required and so on)
        /// </summary>
        public int Quantity
        {
            get { return m_Quantity; }
        }

        /// <summary>
        /// Priority 
        /// </summary>
        public int Priority
        {
            get { return m_Priority; }
        }

        /// <summary>
        /// Size of the sheet in mm² (calculate by length x width)
        /// </summary>
        public decimal Size
        {
            // Example: 2500 x 1250 gives 3,125,000 mm².
            get { return Length * Width; }
        }

        /// <summary>
        /// The price of the 1000mm x 1000mm sheet/bar.
        /// </summary>
        public decimal Price
        {
            get { return m_Price; }
        }

        /// <summary>
        /// Material cost that will be debited according to the part size.
        /// </summary>
        public decimal Costs
        {
            // Size is in mm² and Price is per m², so dividing by 1,000,000 gives m². Example:
            // 3,125,000 / 1,000,000 x 40 = 125.
            get { return Size / 1000000 * m_Price; }
        }

        public RawMaterialType RawMaterialType
        {
            get { return m_RawMaterialType; }
        }

        #endregion
    }
}
