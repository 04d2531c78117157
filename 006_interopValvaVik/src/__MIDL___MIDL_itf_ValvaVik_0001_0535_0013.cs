/*
 * Six curve kinds coded 0 to 5 implicitly; even values are visible, odd hidden.
 */
using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0013
	{
		Z_VISIBLE_CURVE,
		Z_HIDDEN_CURVE,
		Z_VISIBLE_SILHOUETTE_CURVE,
		Z_HIDDEN_SILHOUETTE_CURVE,
		Z_VISIBLE_SMOOTH_CURVE,
		Z_HIDDEN_SMOOTH_CURVE
	}
}
