/*
 * Maps three curve modes to the integers 0, 1 and 2.
 */
using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0006
	{
		Z_CURVES_LINEARIZED = 0,
		Z_CURVES_TRUE = 1,
		Z_CURVES_RASTER = 2
	}
}
