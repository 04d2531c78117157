namespace IcParaflex.Addin.Enumeration
{
    using System;

    #region Jalsario

    /// <summary>
    /// Enumeration for panelType.
    /// </summary>
    public enum JalsarioPanelType
    {
        /// <summary>
        /// Nothing
        /// </summary>
        None = 0,
        /// <summary>
        /// Parametric panel
        /// </summary> 
        Parametric = 1,
        /// <summary>
        /// User Section Panel
        /// </summary>
        UserSection = 2,
    }

    /// <summary>
    /// Enumeration for HasBorder.
    /// </summary>
    public enum JalsarioBorder
    {
        /// <summary>
        /// Nothing
        /// </summary>
        None = 0,
        /// <summary>
        /// The W1
        /// </summary>
        W1 = 1,
        /// <summary>
        /// The L1
        /// </summary>
        L1 = 2,
        /// <summary>
        /// The W2
        /// </summary>
        W2 = 3,
        /// <summary>
        /// The L2
        /// </summary>
        L2 = 4,
    }

    /// <summary>
    /// Enumeration for Grain.
    /// </summary>
    public enum JalsarioGrain
    {
        /// <summary>
        /// Nothing
        /// </summary>
        None = 0,
        /// <summary>
        /// The width
        /// </summary>
        Width = 1,
        /// <summary>
        /// The length
        /// </summary>
        Length = 2,
    }

    #endregion

}
namespace stdole
{
    #region using directives.
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Reflection;
    #endregion

    /// <summary>
    /// Local copy of the OLE IPictureDisp interface, matched to the COM type by its GUID through
    /// TypeIdentifier.
    /// </summary>
    [DefaultMember("Handle"),
    Guid("7BF80981-BF32-101A-8BBB-00AA00300CAB")]
    [ComImport]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeIdentifier]
    public interface IPictureDisp
    {
        /// <summary>
        /// Dispatch id 0 is the default member, so the handle is also what a late-bound caller
        /// reads from the object itself.
        /// </summary>
        [DispId(0)]
        int Handle
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0)]
            get;
        }
    };
}
