/*
 * Three bubble association choices coded 1 to 3; none uses 0.
 */
using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0011
	{
		Z_BUBBLEASSOC_ITEMNUMBER = 1,
		Z_BUBBLEASSOC_QUANTITY = 2,
		Z_BUBBLEASSOC_CUSTOM = 3
	}
}
