/*
 * Declares the managed interop view of a COM object: ICut2DX holds the calls a client makes into
 * it, _ICut2DXEvents describes the three callbacks the object raises, and the delegates give those
 * callbacks managed handler types. None of these types holds code. Every call crosses into the COM
 * object through the runtime's interop layer, which marshals int, double and BSTR arguments and
 * copies out values back into the caller's variables. By signature, the methods fall into a few
 * groups: Set and Get pairs for input data, parameterless Start and Stop calls, per-sheet result
 * queries keyed by SheetIndex, and a ManualArrange family keyed by cut, waste and piece indices.
 */
namespace interop.belvonor {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// ComImport with no InterfaceType attribute makes this a dual interface, which matches the
    /// FDual type-library flag. Early-bound calls go through vtable slots in declaration order, and
    /// late-bound calls go through IDispatch by DispId. Moving, inserting or deleting a method
    /// shifts every later slot and misroutes early-bound calls, even when each DispId is left as it
    /// is. The GUID is what QueryInterface asks for, so a mismatch with the object makes the cast
    /// to this interface fail.
    /// </summary>
    [ComImport()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1014:MarkAssembliesWithClsCompliant")]
    [GuidAttribute("D3F44CC0-E0F0-40C6-A27C-847230ACEFA8")]
    public interface ICut2DX {
        
        /// <summary>
        /// The method has no parameters and no result, so any data it works on must already be held
        /// by the object from earlier calls. InternalCall tells the runtime that the body comes
        /// from the COM call stub, not from managed IL. The signature is not PreserveSig, so a
        /// failing HRESULT from the object surfaces as a managed exception.
        /// </summary>
        [DispId(12)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void StartGuillotine();
        
        /// <summary>
        /// It has the same parameterless shape as StartGuillotine and differs only in DispId 13 and
        /// its vtable slot. A late-bound call by this name and an early-bound call through this
        /// slot must therefore reach the same entry in the object.
        /// </summary>
        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void StartNested();
        
        /// <summary>
        /// It is parameterless like the other Start calls. GetCutMultiStages, further down, returns
        /// a Level value for each cut that GetCut lacks, and the two readers take the same
        /// SheetIndex and CutIndex inputs.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void StartMultiStages();
        
        /// <summary>
        /// Writes one demand entry at Index. All six parameters are 32-bit ints, so a fractional
        /// size has no representation here. CanRotate is a number rather than a bool, so no bool
        /// marshaling conversion is applied to it. UserData and Priority are plain ints whose
        /// meaning is decided by the object.
        /// </summary>
        [DispId(15)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void SetDemandPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Length, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Width, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CanRotate, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int UserData, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Priority);
        
        /// <summary>
        /// Reads back the five fields that SetDemandPiece writes, in the same order, as out
        /// parameters. The marshaler copies each value into the caller's variable after the call
        /// returns. C# requires all five variables to be supplied even when only one is wanted.
        /// </summary>
        [DispId(16)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetDemandPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, out int Length, out int Width, out int CanRotate, out int UserData, out int Priority);
        
        /// <summary>
        /// Takes no arguments and returns nothing, so the call itself reports nothing beyond a
        /// failing HRESULT. Whether it can take effect while a Start call is still running depends
        /// on the object's threading model, which this declaration does not set.
        /// </summary>
        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void Stop();
        
        /// <summary>
        /// Takes ten int inputs: Index, Length and Width, four trim values, UserData, Priority and
        /// NumberOfHoles. SetRepositoryHole further down addresses a hole by RepositoryIndex and
        /// HoleIndex. The count given here and those per-hole calls therefore both refer to a
        /// repository entry by index.
        /// </summary>
        [DispId(18)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void SetRepositoryPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Length, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Width, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimTop, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimLeft, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimBottom, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimRight, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int UserData, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Priority, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int NumberOfHoles);
        
        /// <summary>
        /// Mirrors SetRepositoryPiece: the Index goes in, and the nine remaining fields come back
        /// as out ints in the same order that SetRepositoryPiece takes them.
        /// </summary>
        [DispId(19)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetRepositoryPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, out int Length, out int Width, out int TrimTop, out int TrimLeft, out int TrimBottom, out int TrimRight, out int UserData, out int Priority, out int NumberOfHoles);
        
        /// <summary>
        /// Both strings cross as BSTRs. For each managed string the marshaler allocates a BSTR that
        /// lasts for the call and frees it afterwards. A null string arrives as a null BSTR, and
        /// how that is handled is up to the object.
        /// </summary>
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void RegisterOptimization2DX([In] [MarshalAs(UnmanagedType.BStr)] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] string UserName, [In] [MarshalAs(UnmanagedType.BStr)] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] string SerialNumber);
        
        /// <summary>
        /// This is the first of several per-sheet queries that share one shape: SheetIndex in, one
        /// result out, then RepositoryIndex and RepositoryUserData out. Each caller has to pass all
        /// four arguments, even when the repository values are not needed.
        /// </summary>
        [DispId(37)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void NumberOfCuttings([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out int NumberOfCuts, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// The count it returns pairs by signature with GetUtilizedDemandPiece, which takes the
        /// same SheetIndex plus a PieceIndex.
        /// </summary>
        [DispId(38)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void NumberOfUtilizedDemandPieces([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out int NumberOfUtilizedPieces, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Pairs by signature with GetWastePiece, which takes SheetIndex plus a WasteIndex. The out
        /// parameter has the same name as the method, which C# allows because parameters and
        /// members live in different scopes.
        /// </summary>
        [DispId(39)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void NumberOfWastePieces([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out int NumberOfWastePieces, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// The result is a double while every size going in is an int. A double can therefore carry
        /// fractions, and magnitudes past int.MaxValue (2,147,483,647), that no input here can
        /// carry. The out parameter again shares the method's name.
        /// </summary>
        [DispId(40)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void SurfaceCovered([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out double SurfaceCovered, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Returns one cut on a sheet as four corner coordinates plus CutThickness, followed by the
        /// repository pair, for seven outs in all. BasicCNCGetCut and GetCutMultiStages return the
        /// same leading fields and add Level, and in one case Type.
        /// </summary>
        [DispId(41)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Besides the placed rectangle and a Rotated flag as an int, it returns RepositoryIndex,
        /// DemandIndex and both user-data values, eleven parameters in all. Out parameters are
        /// assigned by position, so a caller must pass the variables in exactly this order.
        /// </summary>
        [DispId(42)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetUtilizedDemandPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int PieceIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Rotated, out int RepositoryIndex, out int DemandIndex, out int RepositoryUserData, out int DemandUserData);
        
        /// <summary>
        /// Shaped like GetUtilizedDemandPiece but without the rotation and demand fields: a
        /// rectangle for the entry at WasteIndex on SheetIndex, followed by the repository pair.
        /// </summary>
        [DispId(43)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetWastePiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int WasteIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// This is the reverse lookup. It is keyed by DemandIndex instead of SheetIndex and returns
        /// a SheetIndex and RepositoryIndex together with both user-data values. Its out order puts
        /// DemandUserData before RepositoryUserData, which is the reverse of
        /// GetUtilizedDemandPiece.
        /// </summary>
        [DispId(44)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void DemandPieceUtilized([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int DemandIndex, out int SheetIndex, out int RepositoryIndex, out int DemandUserData, out int RepositoryUserData);
        
        /// <summary>
        /// Its DispId 36 is lower than those of the methods declared around it. Late binding uses
        /// the DispId and early binding uses the declaration slot, so neither may be renumbered or
        /// reordered on its own. Utilized comes back as an int rather than a bool.
        /// </summary>
        [DispId(36)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void RepositoryPieceUtilized([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, out int Utilized, out int RepositoryUserData);
        
        /// <summary>
        /// Given a SheetIndex, it returns only the repository pair that the per-sheet queries also
        /// report, with no count or measurement alongside it.
        /// </summary>
        [DispId(46)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetUtilizedRepositoryPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// The ManualArrange Set calls write a cut, demand piece or waste at Index with explicit
        /// coordinates. Matching ManualArrangeGet calls near the end read the same fields back by
        /// Index. None of this family takes a SheetIndex, so these calls name no sheet.
        /// </summary>
        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeSetCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutThickness);
        
        /// <summary>
        /// Rotated and UserData come last. This matches the out order of
        /// ManualArrangeGetDemandPiece, where the last field is named UserDefinedData.
        /// </summary>
        [DispId(45)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeSetDemandPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Rotated, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int UserData);
        
        /// <summary>
        /// A waste is written here as a bare rectangle, with no thickness, rotation or user data.
        /// This matches the four outs of ManualArrangeGetWaste.
        /// </summary>
        [DispId(47)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeSetWaste([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY);
        
        /// <summary>
        /// Takes a rectangle, Rotated, CutType and UserData. It returns five indices, namely one
        /// waste removed, two wastes inserted and two cuts inserted, followed by AllowAdd. Because
        /// AllowAdd comes back in the same call, the index outs are read alongside it rather than
        /// after a separate check.
        /// </summary>
        [DispId(48)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGuillotineAddPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Rotated, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutType, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int UserData, out int IndexWasteRemoved, out int IndexWasteInserted1, out int IndexWasteInserted2, out int IndexCutInserted1, out int IndexCutInserted2, out int AllowAdd);
        
        /// <summary>
        /// Takes the same rectangle and CutType as ManualArrangeGuillotineAddPiece but no rotation
        /// or user data. It returns only AllowCut and no indices.
        /// </summary>
        [DispId(49)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeIsValidPositionForAPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutType, out int AllowCut);
        
        /// <summary>
        /// Has the same six outs as ManualArrangeGuillotineAddPiece, in the same order, but takes
        /// no CutType input. Code that moves between the two must drop or add that argument.
        /// </summary>
        [DispId(50)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeNStagesAddPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Rotated, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int UserData, out int IndexWasteRemoved, out int IndexWasteInserted1, out int IndexWasteInserted2, out int IndexCutInserted1, out int IndexCutInserted2, out int AllowAdd);
        
        /// <summary>
        /// Takes a piece index and returns nothing. Unlike the add calls, it hands back no removed
        /// or inserted indices, and a failure can show only as an exception from a failing HRESULT.
        /// </summary>
        [DispId(51)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGuillotineRemovePiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexOfPiece);
        
        /// <summary>
        /// Gives the piece at Index a new rectangle, Rotated flag and CutType, and returns
        /// AllowMove. Unlike the add calls, it returns no indices of changed cuts or wastes.
        /// </summary>
        [DispId(52)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGuillotineMovePiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Rotated, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutType, out int AllowMove);
        
        /// <summary>
        /// The cut is given as a single point X, Y with CutType and CutThickness, not as a
        /// rectangle. AllowCut comes first among the outs here, while the add-piece calls put
        /// AllowAdd last, so a caller must follow each order exactly.
        /// </summary>
        [DispId(53)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeAddCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int X, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Y, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutType, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutThickness, out int AllowCut, out int IndexOfAddedCut, out int IndexOfRemovedWaste, out int IndexOfAddedWaste1, out int IndexOfAddedWaste2);
        
        /// <summary>
        /// Takes three cut indices and returns three new cut indices followed by AllowJoin. The
        /// flag comes last here, unlike ManualArrangeAddCut.
        /// </summary>
        [DispId(54)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGlueCuts([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut1, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut2, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut3, out int IndexNewCut1, out int IndexNewCut2, out int IndexNewCut3, out int AllowJoin);
        
        /// <summary>
        /// Returns two removed waste indices and one inserted waste index, the reverse of the
        /// counts in ManualArrangeAddCut, which reports one waste removed and two added.
        /// ManualArrangeIsValidRemoveCut takes the same IndexCut and returns AllowRemove.
        /// </summary>
        [DispId(56)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeRemoveCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut, out int IndexRemovedWaste1, out int IndexRemovedWaste2, out int IndexInsertedWaste);
        
        /// <summary>
        /// The out parameter is JoinPerformed rather than an Allow flag.
        /// ManualArrangeIsValidSwitchCut takes the same IndexCut and returns AllowSwitch.
        /// </summary>
        [DispId(57)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeSwitchCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut, out int JoinPerformed);
        
        /// <summary>
        /// Takes one IndexCut and returns a single int, AllowSwitch, with no index changes to
        /// track.
        /// </summary>
        [DispId(58)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeIsValidSwitchCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut, out int AllowSwitch);
        
        /// <summary>
        /// Takes one IndexCut and returns AllowRemove. It has the same input as
        /// ManualArrangeRemoveCut, so the same value can be passed to both.
        /// </summary>
        [DispId(59)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeIsValidRemoveCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut, out int AllowRemove);
        
        /// <summary>
        /// Takes a cut index and a point X, Y. Its signature is identical to
        /// ManualArrangeIsValidSwitchCutOrientation, out parameter name included, so the two differ
        /// only by method name, DispId (60 versus 61) and slot.
        /// </summary>
        [DispId(60)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeSwitchCutOrientation([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int X, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Y, out int AllowSwitchOrientation);
        
        /// <summary>
        /// Has the same signature as ManualArrangeSwitchCutOrientation, so swapping the two calls
        /// still compiles, and only the method name shows which one is meant.
        /// </summary>
        [DispId(61)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeIsValidSwitchCutOrientation([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int IndexCut, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int X, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Y, out int AllowSwitchOrientation);
        
        /// <summary>
        /// Takes the same four inputs as ManualArrangeAddCut, in the same order, and returns a
        /// single AllowAddCut in place of the five outs that ManualArrangeAddCut returns.
        /// </summary>
        [DispId(62)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeIsValidAddCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int X, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Y, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutType, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutThickness, out int AllowAddCut);
        
        /// <summary>
        /// Its signature is identical to ManualArrangeIsValidPositionForAPiece, down to the out
        /// name AllowCut. Only the method name, DispId 63 against 49, and the slot separate the
        /// two.
        /// </summary>
        [DispId(63)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGuillotineIsValidPositionForAPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutType, out int AllowCut);
        
        /// <summary>
        /// FileName crosses as a BSTR. The three int switches follow as separate arguments in the
        /// order input data, parameters, results. Their type admits any int, not just 0 or 1.
        /// </summary>
        [DispId(24)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void SaveToFile([In] [MarshalAs(UnmanagedType.BStr)] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] string FileName, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SaveInputData, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SaveParameters, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SaveResults);
        
        /// <summary>
        /// Takes only the file name, with none of the switches that SaveToFile takes. The
        /// declaration does not show which parts of the object's state loading replaces.
        /// </summary>
        [DispId(65)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void LoadFromFile([In] [MarshalAs(UnmanagedType.BStr)] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] string FileName);
        
        /// <summary>
        /// Writes one hole of a repository entry, addressed by RepositoryIndex and HoleIndex, as a
        /// rectangle with its own user-data int.
        /// </summary>
        [DispId(66)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void SetRepositoryHole([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int RepositoryIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int HoleIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TopY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomX, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int BottomY, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int UserDataofHole);
        
        /// <summary>
        /// Mirrors SetRepositoryHole: the same two indices go in, and the rectangle and hole user
        /// data come back as five out ints in the same order.
        /// </summary>
        [DispId(67)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetRepositoryHole([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int RepositoryIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int HoleIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int UserDataofHole);
        
        /// <summary>
        /// Returns text through an out BSTR. The marshaler turns the returned BSTR into a managed
        /// string and frees the native BSTR, so the caller has no native memory to release.
        /// </summary>
        [DispId(68)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void BasicCNC([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, [MarshalAs(UnmanagedType.BStr)] out string CNC, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Together with GarbageWaste, CutSurface and CutLength, it follows the per-sheet query
        /// shape with a double result. The result is named Surface here and Length in CutLength.
        /// </summary>
        [DispId(77)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void WasteSurface([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// It has exactly the same signature as WasteSurface, so only the method name and DispId 78
        /// tell the two apart at a call site.
        /// </summary>
        [DispId(78)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GarbageWaste([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// It has the same per-sheet shape and double Surface out as WasteSurface and GarbageWaste,
        /// under DispId 79.
        /// </summary>
        [DispId(79)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void CutSurface([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out double Surface, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// It has the same per-sheet shape with a double named Length, under DispId 82. DispIds 80
        /// and 81 are not used by any method of this interface.
        /// </summary>
        [DispId(82)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void CutLength([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out double Length, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// It is parameterless like the other Start calls, so any input it works on must already be
        /// held by the object.
        /// </summary>
        [DispId(83)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void StartNestingRolls();
        
        /// <summary>
        /// Gives a per-sheet count in the same shape as NumberOfCuttings. BasicCNCGetCut takes the
        /// same SheetIndex plus a CutIndex.
        /// </summary>
        [DispId(84)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void BasicCNCNumberOfCuts([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, out int NumberOfCuts, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Returns the GetCut fields plus Level and Type: seven outs before the repository pair and
        /// nine in all. Type is a plain int whose values are set by the object.
        /// </summary>
        [DispId(85)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void BasicCNCGetCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int Level, out int Type, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Shaped like BasicCNCGetCut without Type: six outs (four coordinates, CutThickness and
        /// Level) before the repository pair.
        /// </summary>
        [DispId(76)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void GetCutMultiStages([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int SheetIndex, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int CutIndex, out int TopX, out int TopY, out int BottomX, out int BottomY, out int CutThickness, out int Level, out int RepositoryIndex, out int RepositoryUserData);
        
        /// <summary>
        /// Unlike SetRepositoryPiece, it takes no Index, UserData or Priority, and it names the
        /// hole count NumHoles. Its DispId 205 begins a block numbered well above the rest of the
        /// interface.
        /// </summary>
        [DispId(205)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeSetRepositoryPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Length, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Width, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimTop, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimLeft, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimBottom, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int TrimRight, [In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int NumHoles);
        
        /// <summary>
        /// Mirrors ManualArrangeSetRepositoryPiece with seven out ints in the same order. No index
        /// is taken, since the setter takes none either.
        /// </summary>
        [DispId(206)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGetRepositoryPiece(out int Length, out int Width, out int TrimTop, out int TrimLeft, out int TrimBottom, out int TrimRight, out int NumHoles);
        
        /// <summary>
        /// Returns the cut at Index, with its thickness named Thickness. Unlike GetCut, it takes no
        /// SheetIndex and returns no repository pair.
        /// </summary>
        [DispId(207)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGetCut([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Thickness);
        
        /// <summary>
        /// Reads back the six fields that ManualArrangeSetDemandPiece writes for an Index, with the
        /// last one named UserDefinedData instead of UserData.
        /// </summary>
        [DispId(208)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGetDemandPiece([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, out int TopX, out int TopY, out int BottomX, out int BottomY, out int Rotated, out int UserDefinedData);
        
        /// <summary>
        /// Reads back the four coordinates that ManualArrangeSetWaste writes for an Index.
        /// </summary>
        [DispId(209)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        void ManualArrangeGetWaste([In] [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1011:ConsiderPassingBaseTypesAsParameters")] int Index, out int TopX, out int TopY, out int BottomX, out int BottomY);
    }
    
    /// <summary>
    /// InterfaceIsIDispatch makes this a dispatch-only interface: the object invokes the callbacks
    /// through IDispatch::Invoke by DispId 1, 2 or 3. The method order here therefore carries no
    /// meaning, but the DispIds must match the object's event source. The GUID identifies the
    /// interface a sink is connected under.
    /// </summary>
    [ComImport()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    [GuidAttribute("1B474B5B-B4BE-42DD-BA44-0BFABB2142BE")]
    [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _ICut2DXEvents {
        
        /// <summary>
        /// PreserveSig keeps the signature as declared instead of the HRESULT-translated form. None
        /// of the three callbacks takes arguments, so a handler learns only which one fired, and
        /// any details would have to come from calls on ICut2DX.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        [PreserveSig()]
        void OnProgress();
        
        /// <summary>
        /// It has the same empty signature as OnProgress. DispId 2 is what the object uses to
        /// invoke it.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        [PreserveSig()]
        void OnFinish();
        
        /// <summary>
        /// It has the same empty signature, invoked through DispId 3, and is the only callback
        /// named after the ManualArrange family.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1030:UseEventsWhereAppropriate")]
        [PreserveSig()]
        void OnAfterManualArrange();
    }
    
    /// <summary>
    /// ComVisible(false) keeps the delegate out of any type library exported from this assembly.
    /// Its empty parameter list and void return match OnProgress, so a method of that shape can
    /// serve as a handler for it.
    /// </summary>
    [ComVisible(false)]
    [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1009:DeclareEventHandlersCorrectly")]
    public delegate void _ICut2DXEvents_OnProgressEventHandler();
    
    /// <summary>
    /// It matches the empty signature of OnFinish in the same way.
    /// </summary>
    [ComVisible(false)]
    [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1009:DeclareEventHandlersCorrectly")]
    public delegate void _ICut2DXEvents_OnFinishEventHandler();
    
    /// <summary>
    /// It matches the empty signature of OnAfterManualArrange in the same way.
    /// </summary>
    [ComVisible(false)]
    [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1009:DeclareEventHandlersCorrectly")]
    public delegate void _ICut2DXEvents_OnAfterManualArrangeEventHandler();
}
