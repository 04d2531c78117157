/*
 * Five JPG quality levels, coded 0 to 4 in order from draft to highest.
 */
using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0007
	{
		Z_JPG_QUALITY_DRAFT = 0,
		Z_JPG_QUALITY_LOW = 1,
		Z_JPG_QUALITY_MEDIUM = 2,
		Z_JPG_QUALITY_HIGH = 3,
		Z_JPG_QUALITY_HIGHEST = 4
	}
}
