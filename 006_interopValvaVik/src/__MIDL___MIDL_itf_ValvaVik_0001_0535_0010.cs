using System.Runtime.CompilerServices;

namespace interop.ValvaVik
{
	/// <summary>
	/// What to include in the output BOM file
	/// </summary>

	public enum __MIDL___MIDL_itf_ValvaVik_0001_0535_0010
	{
		/// <summary>
		/// Numbering starts at 1, so a default (zero) value matches no member.
		/// </summary>
		Z_BOMSTYLE_PARTSONLY = 1,
		Z_BOMSTYLE_TOPLEVELONLY = 2,
		Z_BOMSTYLE_INDENTEDLIST = 3,
		Z_BOMSTYLE_TOTALCOUNT_PARTS = 4
	}
}
