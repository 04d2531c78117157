using System.Runtime.InteropServices;

namespace interop.belvonor
{
    /// <summary>
    /// Coclass interface of the cutting engine, the part of the import the library declares its
    /// engine with: the methods of ICut2DX, the events of _ICut2DXEvents and the engine's
    /// properties, which the import's ICut2DX leaves out. "new Cut2DX()" creates the CoClass.
    /// </summary>
    [ComImport]
    [Guid("D3F44CC0-E0F0-40C6-A27C-847230ACEFA8")]
    [CoClass(typeof(Cut2DXEngine))]
    public interface Cut2DX : ICut2DX, _ICut2DXEvents_Event
    {
        /// <summary>
        /// Number of demand slots that SetDemandPiece fills, one per piece.
        /// </summary>
        int NumberOfDemandPieces { get; set; }

        /// <summary>
        /// Number of stock slots that SetRepositoryPiece fills, one per sheet.
        /// </summary>
        int NumberOfRepositoryPieces { get; set; }

        /// <summary>
        /// Kerf of the saw blade, in the same units as the sizes.
        /// </summary>
        int BladeWidth { get; set; }

        /// <summary>
        /// Number of sheets used by the last run; the SheetIndex of the result queries runs below it.
        /// </summary>
        int TotalNumberOfUtilizedRepositoryPieces { get; }
    }
}
