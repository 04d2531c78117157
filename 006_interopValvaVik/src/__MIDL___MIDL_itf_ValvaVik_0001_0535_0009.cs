/*
 * Four layout modes with explicit integer codes.
 */
using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0009
	{
		Z_LAYOUT_MODE_NONE = 0,
		/// <summary>
		/// No member uses the value 1.
		/// </summary>
		Z_LAYOUT_MODE_PHL = 2,
		Z_LAYOUT_MODE_VHL = 3,
		Z_LAYOUT_MODE_RASTER = 4
	}
}
