/*
 * Declares the dispatch-only event interface that DocSpCheckerClass names in ComSourceInterfaces.
 * The COM object raises these seven callbacks, and the matching __DocSpChecker_*EventHandler
 * delegates let managed code subscribe to them. Only SpellMenuPopupAsked carries data; the other
 * six take no arguments.
 */
namespace ZalviTra
{
    using GridEX20;
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// InterfaceType(2) means the source calls subscribers only through IDispatch::Invoke, so the
    /// DispIds decide which handler runs.
    /// </summary>
    [ComImport, Guid("46FC656B-507A-4C2B-BEF8-E17AFDCD6EA9"), TypeLibType((short) 0x1090), InterfaceType(2)]
    public interface __DocSpChecker
    {
        /// <summary>
        /// This version takes five ref parameters, without the Docked and CanRefresh of the
        /// __CSpChecker variant, so the two handler delegates cannot be used in place of each
        /// other.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SpellMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// DispIds 1 to 7 must match what the source passes to Invoke, because renumbering would
        /// route events to the wrong handler.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SpellNewAsked();
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void NewFindSpell();
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refresh();
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CollapseAll();
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ExpandAll();
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ClearAll();
    }
}
