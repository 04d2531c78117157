namespace Calronia.Optimize
{
    /// <summary>
    /// Machine figures the summary turns into cutting time and costs.
    /// </summary>
    public class CostPriceSettings
    {
        /// <summary>
        /// Setup time per sheet/bar in seconds
        /// </summary>
        public decimal SetupTimeSheet { get; set; }

        /// <summary>
        /// Cutting speed in m/min
        /// </summary>
        public decimal CuttingSpeed { get; set; }

        /// <summary>
        /// Cost per minute of cutting
        /// </summary>
        public decimal CostRate { get; set; }
    }
}
