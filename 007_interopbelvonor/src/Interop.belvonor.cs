/*
 * Declares a managed wrapper for a COM class so .NET code can create it and call it. Every member
 * is an extern stub with no managed body, and the runtime forwards each call to the COM object.
 * Input goes in through indexed setters for demand pieces, repository pieces and holes, or through
 * LoadFromFile. Results are read back per sheet, using count methods paired with index-based
 * getters. Every member that takes a SheetIndex also returns a RepositoryIndex and
 * RepositoryUserData, which ties each sheet to a repository entry. The ManualArrange members read
 * and edit a layout by index, and they report their outcomes through out parameters.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace interop.belvonor
{
	/// <summary>
	/// ComImport with this Guid makes `new Cut2DXClass()` activate the COM class registered under
	/// that CLSID, and activation throws a COMException when no such class is registered.
	/// ComSourceInterfaces exposes the events of _ICut2DXEvents through the _ICut2DXEvents_Event
	/// interface that the class implements.
	/// </summary>
	[ComImport]
	[Guid("3A7A203B-5B4C-4737-9A67-99B898AA398B")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("interop.belvonor._ICut2DXEvents")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	public class Cut2DXClass : ICut2DX, Cut2DX, _ICut2DXEvents_Event
	{
		/// <summary>
		/// Each member here is extern with InternalCall, so the runtime supplies the call into the
		/// COM object. A failing HRESULT from the server surfaces as an exception. Each DispId must
		/// match the id the COM server publishes, because late-bound callers look members up by
		/// that number.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(12)]
		public virtual extern void StartGuillotine();

		/// <summary>
		/// These Start methods take no input and return nothing, so their effect can only be
		/// observed through the other members.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13)]
		public virtual extern void StartNested();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		public virtual extern void StartMultiStages();

		/// <summary>
		/// Every field is passed as an int, including CanRotate. Index selects the slot, and
		/// GetDemandPiece takes the same Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15)]
		public virtual extern void SetDemandPiece([In] int Index, [In] int Length, [In] int Width, [In] int CanRotate, [In] int UserData, [In] int Priority);

		/// <summary>
		/// Reads back the same six fields that SetDemandPiece writes, using out parameters that the
		/// COM call fills.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(16)]
		public virtual extern void GetDemandPiece([In] int Index, out int Length, out int Width, out int CanRotate, out int UserData, out int Priority);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(17)]
		public virtual extern void Stop();

		/// <summary>
		/// The NumberOfHoles set here is separate from the hole geometry, which is written per hole
		/// through SetRepositoryHole with a RepositoryIndex and a HoleIndex.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(18)]
		public virtual extern void SetRepositoryPiece([In] int Index, [In] int Length, [In] int Width, [In] int TrimTop, [In] int TrimLeft, [In] int TrimBottom, [In] int TrimRight, [In] int UserData, [In] int Priority, [In] int NumberOfHoles);

		/// <summary>
		/// This is the out-parameter mirror of SetRepositoryPiece, with the same ten fields in the
		/// same order.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(19)]
		public virtual extern void GetRepositoryPiece([In] int Index, out int Length, out int Width, out int TrimTop, out int TrimLeft, out int TrimBottom, out int TrimRight, out int UserData, out int Priority, out int NumberOfHoles);

		/// <summary>
		/// Both strings are marshaled as BSTRs, and a null string is passed as a null BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(26)]
		public virtual extern void RegisterOptimization2DX([In] [MarshalAs(UnmanagedType.BStr)] string UserName, [In] [MarshalAs(UnmanagedType.BStr)] string SerialNumber);

		/// <summary>
		/// This gives a per-sheet count named NumberOfCuts. GetCut takes the same SheetIndex
		/// together with a CutIndex.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(37)]
		public virtual extern void NumberOfCuttings([In] int SheetIndex, out int NumberOfCuts, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// This gives the per-sheet count that pairs with the PieceIndex argument of
		/// GetUtilizedDemandPiece.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(38)]
		public virtual extern void NumberOfUtilizedDemandPieces([In] int SheetIndex, out int NumberOfUtilizedPieces, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// This gives the per-sheet count that pairs with the WasteIndex argument of GetWastePiece.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(39)]
		public virtual extern void NumberOfWastePieces([In] int SheetIndex, out int NumberOfWastePieces, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// Unlike the count methods, this one returns a double.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(40)]
		public virtual extern void SurfaceCovered([In] int SheetIndex, out double SurfaceCovered, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// Each cut comes back as two integer corner points plus a CutThickness, along with the
		/// sheet's repository values.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(41)]
		public virtual extern void GetCut([In] int SheetIndex, [In] int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// A single call returns the placed rectangle, the Rotated flag, and both the demand and
		/// repository index and user data.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(42)]
		public virtual extern void GetUtilizedDemandPiece([In] int SheetIndex, [In] int PieceIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Rotated, out int RepositoryIndex, out int DemandIndex, out int RepositoryUserData, out int DemandUserData);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(43)]
		public virtual extern void GetWastePiece([In] int SheetIndex, [In] int WasteIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// This works the reverse way from GetUtilizedDemandPiece. It starts from a DemandIndex and
		/// returns the SheetIndex and repository values linked to it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(44)]
		public virtual extern void DemandPieceUtilized([In] int DemandIndex, out int SheetIndex, out int RepositoryIndex, out int DemandUserData, out int RepositoryUserData);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(36)]
		public virtual extern void RepositoryPieceUtilized([In] int Index, out int Utilized, out int RepositoryUserData);

		/// <summary>
		/// Returns only the repository index and user data for a sheet, without any geometry.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(46)]
		public virtual extern void GetUtilizedRepositoryPiece([In] int SheetIndex, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// ManualArrangeSetCut, SetDemandPiece and SetWaste write entries by Index. The matching
		/// ManualArrangeGet methods at the end of the class take the same Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		public virtual extern void ManualArrangeSetCut([In] int Index, [In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int CutThickness);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(45)]
		public virtual extern void ManualArrangeSetDemandPiece([In] int Index, [In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int Rotated, [In] int UserData);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(47)]
		public virtual extern void ManualArrangeSetWaste([In] int Index, [In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY);

		/// <summary>
		/// The caller passes one rectangle in and gets back the index of one removed waste, up to
		/// two inserted wastes and two inserted cuts, plus AllowAdd, all from one call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(48)]
		public virtual extern void ManualArrangeGuillotineAddPiece([In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int Rotated, [In] int CutType, [In] int UserData, out int IndexWasteRemoved, out int IndexWasteInserted1, out int IndexWasteInserted2, out int IndexCutInserted1, out int IndexCutInserted2, out int AllowAdd);

		/// <summary>
		/// This has the same signature as ManualArrangeGuillotineIsValidPositionForAPiece, but it
		/// is a separate member with a different DispId.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(49)]
		public virtual extern void ManualArrangeIsValidPositionForAPiece([In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int CutType, out int AllowCut);

		/// <summary>
		/// This matches ManualArrangeGuillotineAddPiece except that it has no CutType argument.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(50)]
		public virtual extern void ManualArrangeNStagesAddPiece([In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int Rotated, [In] int UserData, out int IndexWasteRemoved, out int IndexWasteInserted1, out int IndexWasteInserted2, out int IndexCutInserted1, out int IndexCutInserted2, out int AllowAdd);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(51)]
		public virtual extern void ManualArrangeGuillotineRemovePiece([In] int IndexOfPiece);

		/// <summary>
		/// Unlike AddPiece, this reports only AllowMove and no changed indices.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(52)]
		public virtual extern void ManualArrangeGuillotineMovePiece([In] int Index, [In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int Rotated, [In] int CutType, out int AllowMove);

		/// <summary>
		/// ManualArrangeIsValidAddCut takes the same four inputs and returns only the allow value,
		/// so it can be called before this one to check the same request.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(53)]
		public virtual extern void ManualArrangeAddCut([In] int X, [In] int Y, [In] int CutType, [In] int CutThickness, out int AllowCut, out int IndexOfAddedCut, out int IndexOfRemovedWaste, out int IndexOfAddedWaste1, out int IndexOfAddedWaste2);

		/// <summary>
		/// Takes three cut indices and returns three new cut indices together with AllowJoin.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(54)]
		public virtual extern void ManualArrangeGlueCuts([In] int IndexCut1, [In] int IndexCut2, [In] int IndexCut3, out int IndexNewCut1, out int IndexNewCut2, out int IndexNewCut3, out int AllowJoin);

		/// <summary>
		/// ManualArrangeIsValidRemoveCut takes the same IndexCut and returns only AllowRemove.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(56)]
		public virtual extern void ManualArrangeRemoveCut([In] int IndexCut, out int IndexRemovedWaste1, out int IndexRemovedWaste2, out int IndexInsertedWaste);

		/// <summary>
		/// ManualArrangeIsValidSwitchCut is the check-only counterpart that takes the same
		/// IndexCut.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(57)]
		public virtual extern void ManualArrangeSwitchCut([In] int IndexCut, out int JoinPerformed);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(58)]
		public virtual extern void ManualArrangeIsValidSwitchCut([In] int IndexCut, out int AllowSwitch);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(59)]
		public virtual extern void ManualArrangeIsValidRemoveCut([In] int IndexCut, out int AllowRemove);

		/// <summary>
		/// ManualArrangeIsValidSwitchCutOrientation takes the same IndexCut, X and Y and returns
		/// the same out value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(60)]
		public virtual extern void ManualArrangeSwitchCutOrientation([In] int IndexCut, [In] int X, [In] int Y, out int AllowSwitchOrientation);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(61)]
		public virtual extern void ManualArrangeIsValidSwitchCutOrientation([In] int IndexCut, [In] int X, [In] int Y, out int AllowSwitchOrientation);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(62)]
		public virtual extern void ManualArrangeIsValidAddCut([In] int X, [In] int Y, [In] int CutType, [In] int CutThickness, out int AllowAddCut);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(63)]
		public virtual extern void ManualArrangeGuillotineIsValidPositionForAPiece([In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int CutType, out int AllowCut);

		/// <summary>
		/// The file name is sent as a BSTR. The three ints choose which groups are saved, whereas
		/// LoadFromFile takes only the name.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(24)]
		public virtual extern void SaveToFile([In] [MarshalAs(UnmanagedType.BStr)] string FileName, [In] int SaveInputData, [In] int SaveParameters, [In] int SaveResults);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(65)]
		public virtual extern void LoadFromFile([In] [MarshalAs(UnmanagedType.BStr)] string FileName);

		/// <summary>
		/// Holes are addressed by the pair RepositoryIndex and HoleIndex, and GetRepositoryHole
		/// reads them back by that same pair.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(66)]
		public virtual extern void SetRepositoryHole([In] int RepositoryIndex, [In] int HoleIndex, [In] int TopX, [In] int TopY, [In] int BottomX, [In] int BottomY, [In] int UserDataofHole);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(67)]
		public virtual extern void GetRepositoryHole([In] int RepositoryIndex, [In] int HoleIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int UserDataofHole);

		/// <summary>
		/// The CNC text comes back as an out BSTR. The marshaler turns it into a string and frees
		/// the native copy, and a null BSTR becomes null.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(68)]
		public virtual extern void BasicCNC([In] int SheetIndex, [MarshalAs(UnmanagedType.BStr)] out string CNC, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// WasteSurface, GarbageWaste and CutSurface share one shape. Each returns a double named
		/// Surface for a given sheet.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(77)]
		public virtual extern void WasteSurface([In] int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(78)]
		public virtual extern void GarbageWaste([In] int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(79)]
		public virtual extern void CutSurface([In] int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// Returns a double, so the value is not limited to whole units, unlike the integer
		/// coordinates.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(82)]
		public virtual extern void CutLength([In] int SheetIndex, out double Length, out int RepositoryIndex, out int RepositoryUserData);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(83)]
		public virtual extern void StartNestingRolls();

		/// <summary>
		/// This gives the per-sheet count that pairs with the CutIndex argument of BasicCNCGetCut.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(84)]
		public virtual extern void BasicCNCNumberOfCuts([In] int SheetIndex, out int NumberOfCuts, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// This extends the GetCut outputs with Level and Type.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(85)]
		public virtual extern void BasicCNCGetCut([In] int SheetIndex, [In] int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int Level, out int Type, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// This extends the GetCut outputs with Level only, and it is read with the count from
		/// NumberOfCuttings.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(76)]
		public virtual extern void GetCutMultiStages([In] int SheetIndex, [In] int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int Level, out int RepositoryIndex, out int RepositoryUserData);

		/// <summary>
		/// Unlike SetRepositoryPiece, this takes no Index, no UserData and no Priority.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(205)]
		public virtual extern void ManualArrangeSetRepositoryPiece([In] int Length, [In] int Width, [In] int TrimTop, [In] int TrimLeft, [In] int TrimBottom, [In] int TrimRight, [In] int NumHoles);

		/// <summary>
		/// Returns the same seven fields that ManualArrangeSetRepositoryPiece accepts.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(206)]
		public virtual extern void ManualArrangeGetRepositoryPiece(out int Length, out int Width, out int TrimTop, out int TrimLeft, out int TrimBottom, out int TrimRight, out int NumHoles);

		/// <summary>
		/// Reads one cut by Index with the same geometry fields that ManualArrangeSetCut writes.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(207)]
		public virtual extern void ManualArrangeGetCut([In] int Index, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Thickness);

		/// <summary>
		/// Here the user data comes back as UserDefinedData, in the position where
		/// ManualArrangeSetDemandPiece takes UserData.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(208)]
		public virtual extern void ManualArrangeGetDemandPiece([In] int Index, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Rotated, out int UserDefinedData);

		/// <summary>
		/// Reads one waste rectangle by Index. This is the counterpart of ManualArrangeSetWaste.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(209)]
		public virtual extern void ManualArrangeGetWaste([In] int Index, out int TopX, out int TopY, out int BottomX, out int BottomY);
	}
}
