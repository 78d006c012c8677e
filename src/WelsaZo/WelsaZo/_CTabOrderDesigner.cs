using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace WelsaZo
{
    /// <summary>
    /// Dual COM interface of the designer; calls bind by the GUID and the DispIds below, so neither
    /// may change without the type library. The refs of AddItemToList, GetNewOrder and Init carry no
    /// [In, Out] (here and on the class): a ref is in and out anyway, and Mono hands nothing in
    /// through a ref marked [Out].
    /// </summary>
    [ComImport()]
    [Guid("AA200EAC-0E54-4EEE-95F7-0A8CB37A90A3")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CTabOrderDesigner
    {
        /// <summary>
        /// True after FinishedAdding when no control made it into the list.
        /// </summary>
        [DispId(1610809344)]
        bool HasNoControls { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Called once per control before FinishedAdding; every argument is ref, so the designer
        /// may write back into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        void AddItemToList(
            ref bool TabStop,
            ref bool NoTabIndex,
            [MarshalAs(UnmanagedType.BStr)]
            ref string Name,
            [MarshalAs(UnmanagedType.BStr)]
            ref string SignificantProperty,
            ref short Index,
            ref int Left,
            ref int Top);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        void FinishedAdding();

        /// <summary>
        /// Position selects the entry to read; ControlName, Index and TabStop are out values filled
        /// for that position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        void GetNewOrder(
            ref short Position,
            [MarshalAs(UnmanagedType.BStr)]
            ref string ControlName,
            ref short Index,
            ref bool TabStop);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        bool GetOption();

        /// <summary>
        /// Must run before any list call; DTE2 and the settings object are passed as interface
        /// pointers, DesignerName as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        void Init(
            [MarshalAs(UnmanagedType.Interface)]
            ref EnvDTE80.DTE2 oDTE,
            [MarshalAs(UnmanagedType.Interface)]
            ref DraraRen.CAppSettings AppSettingsObject_HKCU,
            [MarshalAs(UnmanagedType.BStr)]
            ref string DesignerName);

        /// <summary>
        /// Short return bounds the list to 32767 entries; use it as the limit for GetNewOrder
        /// positions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        short ListCount();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        void Shutdown();
    }
}
