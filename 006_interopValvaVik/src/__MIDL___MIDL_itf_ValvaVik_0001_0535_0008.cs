/*
 * Three color depth choices coded 0 to 2; 0 minimizes storage.
 */
using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0008
	{
		Z_COLOR_DEPTH_MINIMIZE_STORAGE = 0,
		Z_COLOR_DEPTH_8BIT = 1,
		Z_COLOR_DEPTH_24BIT = 2
	}
}
