/*
 * Declares COM interop types through which managed code drives an external automation server by
 * late binding. Each interface is a dispatch interface whose calls the runtime routes through
 * IDispatch by DispId, and CBOMMasterClass is a creatable coclass. No managed logic lives here:
 * the runtime builds wrappers from the attributes, so the Guid, DispId and MarshalAs values are
 * the contract and must match the server. Objects come back typed as object holding an IDispatch
 * pointer, so callers cast them to one of these interfaces or use dynamic to keep navigating, for
 * example from a collection's Item to an entry and then to its Parent.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DordaTra {
    /// <summary>
    /// Every member is reached by its DispId rather than by its position in the interface.
    /// Reordering members changes nothing, but changing a DispId sends calls to a different server
    /// member.
    /// </summary>
    [ComImport, Guid("00028F4D-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface BOMTableRow
    {
        /// <summary>
        /// Cells is read as a plain int through DispId 1, while individual cells are fetched as
        /// dispatch objects through GetCell.
        /// </summary>
        [DispId(1)]
        int Cells { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] get; }

        [DispId(3)]
        object Shapes { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(3)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Application has both accessors under DispId 4, and the setter hands the assigned value
        /// to the server as an IDispatch pointer.
        /// </summary>
        [DispId(4)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(4)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        /// <summary>
        /// GetCell uses DispId 2, which sits between the Cells and Shapes properties. The returned
        /// object must be cast or used late-bound to reach the cell's members.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetCell(int Index);
    }

    /// <summary>
    /// ClassInterfaceType.None with FCanCreate makes this a coclass. Constructing it with new asks
    /// COM to create an instance of the class with this Guid. No class interface is generated, so
    /// members are reached through the declared base interfaces or the extern methods below.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), ComImport, Guid("3DE1004A-922D-11CF-AC2E-00A024581E5C"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CBOMMasterClass : BOMMasterNode, CBOMMaster
    {
        /// <summary>
        /// get_BOMEntityType and set_BOMEntityType share DispId 2 because they are the two halves
        /// of one property that takes a shape argument. C# cannot declare a named property with
        /// arguments, so the accessors appear as SpecialName methods, with the shape passed as a
        /// dispatch pointer.
        /// </summary>
        [DispId(0x00000002)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern EBOMEntityType get_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp);

        /// <summary>
        /// The setter takes the same shape argument as the getter, followed by the new value. This
        /// matches the rule that a property's arguments come before the assigned value.
        /// </summary>
        [DispId(0x00000002)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void set_BOMEntityType([In, MarshalAs(UnmanagedType.IDispatch)] object pTreeShapeDisp, [In] EBOMEntityType p1);
    }

    /// <summary>
    /// Position, look-at point and up direction are exposed only as read-only X, Y and Z getters.
    /// To change them, callers use SetPosition, SetLookAtPoint and SetUpDirection, which take all
    /// three coordinates in one call.
    /// </summary>
    [ComImport, Guid("00028F0E-0000-0000-C000-000000000046")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Camera
    {
        [DispId(1)]
        double FieldOfView { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] set; }
        [DispId(2)]
        double PositionX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(2)] get; }
        [DispId(3)]
        double PositionY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(3)] get; }
        [DispId(4)]
        double PositionZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(4)] get; }
        [DispId(6)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(6)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// In this interface Type is DispId 7 and read-write. CameraComponent gives DispId 7 the
        /// name CameraType and uses Type for a different DispId.
        /// </summary>
        [DispId(7)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(7)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(7)] set; }
        [DispId(9)]
        double LookAtPointX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(9)] get; }
        [DispId(10)]
        double LookAtPointY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(10)] get; }
        [DispId(11)]
        double LookAtPointZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(11)] get; }
        [DispId(13)]
        double UpDirectionX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(13)] get; }
        [DispId(14)]
        double UpDirectionY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(14)] get; }
        [DispId(15)]
        double UpDirectionZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(15)] get; }
        [DispId(17)]
        double Scale { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(17)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(17)] set; }
        /// <summary>
        /// SetPosition (5), SetLookAtPoint (12) and SetUpDirection (16) each take the DispId right
        /// after the Z getter of the point they set.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void SetPosition(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        void Zoom(double Angle);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        void SetLookAtPoint(double X, double Y, double Z);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x10)]
        void SetUpDirection(double X, double Y, double Z);
    }

    /// <summary>
    /// For the members the two interfaces share, this interface uses the same DispIds 1 to 17 as
    /// Camera. It adds Shape, Type and the Variable indexer in the 0x10002 to 0x10004 range.
    /// </summary>
    [ComImport, Guid("00028F61-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface CameraComponent
    {
        [DispId(0x10002)]
        object Shape { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x10002)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// This Type is read-only under DispId 0x10003. It is a different member from CameraType,
        /// which is DispId 7 and can be written.
        /// </summary>
        [DispId(0x10003)]
        int Type { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x10003)] get; }

        [DispId(0x00000001)]
        double FieldOfView { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000001)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000001)] set; }

        [DispId(0x00000002)]
        double PositionX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000002)] get; }

        [DispId(0x00000003)]
        double PositionY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000003)] get; }

        [DispId(0x00000004)]
        double PositionZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000004)] get; }

        [DispId(0x00000006)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000006)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0x00000007)]
        int CameraType { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000007)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000007)] set; }

        [DispId(0x00000009)]
        double LookAtPointX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000009)] get; }

        [DispId(0x0000000A)]
        double LookAtPointY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x0000000A)] get; }

        [DispId(0x0000000B)]
        double LookAtPointZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x0000000B)] get; }

        [DispId(0x0000000D)]
        double UpDirectionX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x0000000D)] get; }

        [DispId(0x0000000E)]
        double UpDirectionY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x0000000E)] get; }

        [DispId(0x0000000F)]
        double UpDirectionZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x0000000F)] get; }

        [DispId(0x00000011)]
        double Scale { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000011)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000011)] set; }

        /// <summary>
        /// IndexerName makes this indexer's member name Variable, so callers write component[type,
        /// index]. Both arguments are marshalled as VARIANTs, which means an int, a string or any
        /// other value convertible to a VARIANT passes the marshaller; which kinds the server
        /// accepts is up to the server.
        /// </summary>
        [IndexerName("Variable")]
        [DispId(0x10004)]
        object this[[MarshalAs(UnmanagedType.Struct)] object Type, [MarshalAs(UnmanagedType.Struct)] object Index]
        {
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x10004)] [return: MarshalAs(UnmanagedType.IDispatch)] get;
            // Assigning through the indexer passes the value to the server as an IDispatch pointer
            // under the same DispId 0x10004 as the getter.
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x10004)] [param: MarshalAs(UnmanagedType.IDispatch)] set;
        }

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x00000005)]
        void SetPosition(double X, double Y, double Z);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x00000008)]
        void Zoom(double Angle);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x0000000C)]
        void SetLookAtPoint(double X, double Y, double Z);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x00000010)]
        void SetUpDirection(double X, double Y, double Z);
    }

    /// <summary>
    /// Item takes a plain int, while Remove takes its Index as a VARIANT. Remove can therefore be
    /// handed values other than integers, but Item calls need an integer.
    /// </summary>
    [ComImport, Guid("00028F3B-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface CatalogEntries
    {
        [DispId(0x00000001)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000001)] get; }

        [DispId(0x00000002)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000002)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0x00000003)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000003)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x00000004)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object Item(int Index);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        void Remove([MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// Add takes an existing object as an IDispatch pointer and returns a dispatch object that
        /// the caller can keep to work with the added entry.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add([MarshalAs(UnmanagedType.IDispatch)] object entry);
    }

    [ComImport, Guid("0002C5F1-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface CatalogEntry
    {
        [DispId(0x00000001)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000001)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0x00000002)]
        int Index { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000002)] get; }

        [DispId(0x00000003)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000003)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0x00000004)]
        object Object { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000004)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Label is marshalled as a BSTR in both directions, so a managed string is converted on
        /// every get and set.
        /// </summary>
        [DispId(0x00000005)]
        string Label { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(5)][return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(5)][param: MarshalAs(UnmanagedType.BStr)] set; }

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        void LoadIcon([MarshalAs(UnmanagedType.BStr)] string filename, [MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// The image and mask file names are passed as BSTRs, and iconSize as a VARIANT, so its
        /// exact type is not fixed by this declaration.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        void LoadIconImage([MarshalAs(UnmanagedType.BStr)] string imageFilename, [MarshalAs(UnmanagedType.BStr)] string maskFilename, [MarshalAs(UnmanagedType.Struct)] object iconSize);
    }

    /// <summary>
    /// Add, Remove and Item take every argument as a VARIANT. A caller can pass System.Type.Missing
    /// to send the parameter-not-found VARIANT; whether the server then treats that argument as
    /// omitted is up to the server.
    /// </summary>
    [ComImport, Guid("00028F10-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Catalogs
    {
        [DispId(0x00000001)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000001)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(0x00000002)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x00000002)] get; }

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x00000003)]
        object Add([MarshalAs(UnmanagedType.Struct)] object filename);

        /// <summary>
        /// Remove takes three separate VARIANTs in the order catalog, save, filename. Because all
        /// three have the same managed type, swapping them still compiles but changes what the
        /// server receives.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x00000004)]
        void Remove([MarshalAs(UnmanagedType.Struct)] object catalog, [MarshalAs(UnmanagedType.Struct)] object save, [MarshalAs(UnmanagedType.Struct)] object filename);

        [DispId(0x00000005)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        object Item([MarshalAs(UnmanagedType.Struct)] object Index);
    }

    /// <summary>
    /// Add takes no arguments and returns the created item as a dispatch object. Item takes an int
    /// index, while Remove takes the component as a VARIANT.
    /// </summary>
    [ComImport, Guid("0002C539-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Components
    {
        [DispId(1)]
        object Application { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [DispId(2)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(2)] get; }

        [DispId(3)]
        object Parent { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(3)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        object Add();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item(int Index);

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Remove([MarshalAs(UnmanagedType.Struct)] object component);
    }

    /// <summary>
    /// Unlike most of the other interfaces, the property getters here also carry PreserveSig, the
    /// same as the Activate method.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("3DE05035-922D-11CF-AC2E-00A024581E5C")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface Configuration
    {
        [DispId(0x00000001)]
        object Application { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x00000001)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

        /// <summary>
        /// Name is read-only and marshalled as a BSTR.
        /// </summary>
        [DispId(0x00000002)]
        string Name { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)] [DispId(0x00000002)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        /// <summary>
        /// Activate takes no arguments and returns nothing, so its only observable result is
        /// whatever state change it causes on the server.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0x00000003)]
        void Activate();
    }
}
