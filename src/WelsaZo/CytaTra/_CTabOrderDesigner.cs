/*
 * Declares the COM dual interface through which managed code drives a tab-order designer object
 * implemented outside this assembly. Every member is InternalCall on a ComImport type, so the
 * runtime forwards each call to the COM object, and the DispId values let late-bound callers reach
 * the same members through IDispatch.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using EnvDTE;
namespace CytaTra
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden), Guid("D3110413-910D-40E8-AC1D-9D431B711BC9"), ComImport]
    public interface _CTabOrderDesigner
    {
        /// <summary>
        /// True after FinishedAdding when no control made it into the list.
        /// </summary>
        [DispId(0x60030000)]
        bool HasNoControls { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// All seven arguments are by ref, so the COM side receives pointers and may write back
        /// into any of them; the two strings travel as BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void AddItemToList(ref bool TabStop, ref bool NoTabIndex, [MarshalAs(UnmanagedType.BStr)] ref string Name, [MarshalAs(UnmanagedType.BStr)] ref string SignificantProperty, ref short Index, ref int Left, ref int Top);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void FinishedAdding();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void GetNewOrder(ref short Position, [MarshalAs(UnmanagedType.BStr)] ref string ControlName, ref short Index, ref bool TabStop);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        bool GetOption();
        /// <summary>
        /// Both object arguments are marshaled as COM interface pointers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.BStr)] ref string DesignerName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        short ListCount();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void Shutdown();
    }
}
