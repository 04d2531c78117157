using Calronia.Optimize.Enumeration;

namespace Calronia.Optimize
{
    /// <summary>
    /// Settings of a 2D run: blade, remnant limits, timeout, cutting strategy and where the layouts
    /// are saved.
    /// </summary>
    public class OptimizeSettings
    {
        /// <summary>
        /// Blade width in hundredths of a mm (e.g. 400 = 4mm), handed to the engine as it is
        /// </summary>
        public int BladeWidthCutting { get; set; }

        /// <summary>
        /// Minimum length in mm of an offcut kept as remnant
        /// </summary>
        public decimal ReminantMinimumLengthCutting { get; set; }

        /// <summary>
        /// Minimum width in mm of an offcut kept as remnant
        /// </summary>
        public decimal ReminantMinimumWidthCutting { get; set; }

        /// <summary>
        /// Minimum surface in m² of an offcut kept as remnant
        /// </summary>
        public decimal ReminantMinimumSurfaceCutting { get; set; }

        /// <summary>
        /// Time in seconds after which a run per material is stopped; 0 = no timeout
        /// </summary>
        public int TimeOutSheet { get; set; }

        /// <summary>
        /// Save the layout of each used sheet as PNG in ResultOutputFolder
        /// </summary>
        public bool ResultLayoutToDisk { get; set; }

        public string ResultOutputFolder { get; set; }

        /// <summary>
        /// Guillotine or multi-stage guillotine cutting
        /// </summary>
        public OptimizeType OptimizeType { get; set; }
    }
}
