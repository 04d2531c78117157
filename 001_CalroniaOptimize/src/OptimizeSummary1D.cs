/*
 * Summary row for one bar. Setters change values as they are stored: lengths and costs are rounded
 * to two places, cutting time is rounded up to a whole number, and material cost is multiplied by
 * Quantity.
 */
namespace Calronia.Optimize
{
    using System;

    public class OptimizeSummary1D
    {
        private decimal m_CuttingTime;
        private decimal m_MaterialCosts;
        private decimal m_CuttingCosts;
        private decimal m_CuttingLength;

        public OptimizeSummary1D()
        {
        }

        public Bar1D Bar { get; set; }

        public int Quantity { get; set; }

        /// <summary>
        /// Calculated on each read, e.g. 8 optimized and 2 not optimized give 10.
        /// </summary>
        public int PartsRequired => this.PartsOptimized + this.PartsNotOptimized;

        public int PartsOptimized { get; set; }

        public int PartsNotOptimized { get; set; }

        public decimal CuttingLength
        {
            get { return m_CuttingLength; }
            set { m_CuttingLength = Math.Round(value, 2); }
        }

        public decimal CuttingTime
        {
            get { return m_CuttingTime; }
            // Rounds up, so 12.1 is stored as 13.
            set { m_CuttingTime = Math.Ceiling(value); }
        }

        public decimal MaterialCosts
        {
            get { return m_MaterialCosts; }
            // Multiplies by Quantity when set, so Quantity must be set first; 3 bars at 12.333 are
            // stored as 37.00.
            set { m_MaterialCosts = Math.Round(value * Quantity, 2); }
        }

        public decimal CuttingCosts
        {
            get { return m_CuttingCosts; }
            set { m_CuttingCosts = Math.Round(value, 2); }
        }

        public decimal TotalCosts => this.MaterialCosts + this.CuttingCosts;

        public decimal NetUsage { get; set; }
    }


}
