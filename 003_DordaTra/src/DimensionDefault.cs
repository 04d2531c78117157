/*
 * Declares a managed view of an existing COM object's dispatch interface, so .NET code can read
 * and write a double property and a bool property through late-bound IDispatch calls. The runtime
 * supplies every accessor, and warning 1591 is suppressed because the members carry no XML docs.
 */
#pragma warning disable 1591

namespace DordaTra
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// With ComImport and this GUID, no managed class implements the type. The runtime wraps a COM
    /// object and routes calls by DispId, not by vtable slot.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.GuidAttribute("3DE0501E-922D-11CF-AC2E-00A024581E5C")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    public interface DimensionDefault
    {
        
        /// <summary>
        /// DispId 1 is the number passed to IDispatch::Invoke for both accessors. Changing it
        /// reaches a different COM member.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        double AngularLocation
        {
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// DispId 2 must stay distinct from 1.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        bool UseAngularLocation
        {
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(2)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
    }
}
#pragma warning restore 1591
