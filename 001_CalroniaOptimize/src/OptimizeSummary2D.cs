/*
 * Summary row for one sheet. Setters change values as they are stored: lengths and costs are
 * rounded to two places, cutting time is rounded up, and material cost is multiplied by Quantity.
 * Enumerating it yields this one summary, so a single summary can be used where a collection is
 * needed.
 */
namespace Calronia.Optimize
{
    using System;
    using System.Collections.Generic;

    public class OptimizeSummary2D : System.Collections.IEnumerable
    {
        private decimal m_CuttingTime;
        private decimal m_MaterialCosts;
        private decimal m_CuttingCosts;
        private decimal m_CuttingLength;

        public OptimizeSummary2D()
        {
        }

        public Sheet2D Sheet { get; set; }

        public int Quantity { get; set; }

        public int PartsRequired => this.PartsOptimized + this.PartsNotOptimized;

        public int PartsOptimized { get; set; }

        public int PartsNotOptimized { get; set; }

        public decimal CuttingLength
        {
            get { return m_CuttingLength; }
            // Math.Round on decimal rounds half to even by default, so 1.005 is stored as 1.00.
            set { m_CuttingLength = Math.Round(value, 2); }
        }

        public decimal CuttingTime
        {
            get { return m_CuttingTime; }
            set { m_CuttingTime = Math.Ceiling(value); }
        }

        public decimal MaterialCosts
        {
            get { return m_MaterialCosts; }
            // Quantity must be set first: 4 sheets at 25.125 give 100.50.
            set {
                m_MaterialCosts = Math.Round(value * Quantity,2); }
        }

        public decimal CuttingCosts
        {
            get { return m_CuttingCosts; }
            set { m_CuttingCosts = Math.Round(value,2); }
        }

        public decimal TotalCosts => this.MaterialCosts + this.CuttingCosts;

        public decimal NetUsage { get; set; }

        /// <summary>
        /// Each call builds a new one-item list, so enumeration yields exactly this object once.
        /// </summary>
        public System.Collections.IEnumerator GetEnumerator() =>
            new List<OptimizeSummary2D> { this }.GetEnumerator();
    }


}
