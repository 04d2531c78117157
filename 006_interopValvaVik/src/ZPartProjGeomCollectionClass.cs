/*
 * Declares a creatable COM class whose extern methods the runtime forwards to the COM object
 * registered under this GUID, giving indexed access to curves and their source ids; it also
 * exposes the events interface.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace interop.ValvaVik
{
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("EEC1F56B-4525-4372-96B3-660C250BF7E9")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("interop.ValvaVik._IZPartProjGeomCollectionEvents\0\0")]
	[ComImport]
	public class ZPartProjGeomCollectionClass : IZPartProjGeomCollection, ZPartProjGeomCollection, _IZPartProjGeomCollectionEvents_Event
	{
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Get(int nIndex, [MarshalAs(UnmanagedType.Interface)] ref IZCurve2D ppiCurve);

		[DispId(4)]
		[return: ComAliasName("interop.ValvaVik.LONG_PTR")]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern long GetCurveSourceId([In] int nIndex, [ComAliasName("interop.ValvaVik.eZEntityType")] out eZEntityType peEntType);

		[DispId(5)]
		[return: MarshalAs(UnmanagedType.Struct)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetCurveCountOfSectionLoops();

		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int GetCurveSourceIdEx([In] int nIndex, [ComAliasName("interop.ValvaVik.eZEntityType")] out eZEntityType peEntType, out int pSectionIndex, out int pSilhIndex);
	}
}
