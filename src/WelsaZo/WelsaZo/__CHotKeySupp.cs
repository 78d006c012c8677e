/*
 * Declares a dispatch-only COM interface whose one call, ChangeCaption, binds by DispId 1, and a
 * delegate with the same empty signature for handling it in .NET.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace WelsaZo
{
    [ComImport()]
    [Guid("76520CCF-1F12-446B-9102-C2FC267049E1")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CHotKeySupp
    {
        /// <summary>
        /// PreserveSig: no failure HRESULT becomes an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void ChangeCaption();

    }

    [ComVisible(false)]
    public delegate void __CHotKeySupp_ChangeCaptionEventHandler();
}
