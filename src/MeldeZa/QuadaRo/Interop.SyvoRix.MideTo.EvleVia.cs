/*
 * Declares two COM dispatch interfaces that managed code binds to by dispatch ID, plus one
 * delegate type per interface method with the same parameter list and marshaling. The first
 * interface only passes data one way into the callee: menu-popup state, a short command code with
 * a string, and a project item with a line and column. The second passes several values by
 * reference so the callee can write them back, and also has calls that take no data. Each delegate
 * can hold a managed method whose signature matches its interface member exactly.
 */
namespace QuadaRo {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// InterfaceIsIDispatch means calls go through IDispatch by the DispId on each member. The
    /// DispIds and parameter order, not the method names, must match the COM side. The Guid
    /// identifies this interface to COM and must stay as it is.
    /// </summary>
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("0E22F294-28C5-47AA-AAA1-87785E2C5CBD")]
    public interface __CCodeAnalyzer {
        
        /// <summary>
        /// Coordinates travel as 4-byte floats (R4) and the flags as VARIANT_BOOL, where true is -1
        /// and false is 0. The count is a 4-byte int and HitExtraInfo is a BSTR. Every argument is
        /// In only, so changes the callee makes are not returned.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void MenuPopupAsked(
        [param: In()]
        [param: MarshalAs(UnmanagedType.R4)]
        float X,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.R4)]
        float Y,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.VariantBool)]
        bool Docked,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.VariantBool)]
        bool GroupByBoxVisible,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.I4)]
        int RowCount,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.VariantBool)]
        bool IsRowSelected,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.VariantBool)]
        bool CanRefresh,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.BStr)]
        string HitExtraInfo);
        
        /// <summary>
        /// CommandID is marshaled as a 16-bit integer (I2), so it can only hold values from -32768
        /// to 32767.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OperationAsked(
        [param: In()]
        [param: MarshalAs(UnmanagedType.I2)]
        short CommandID,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.BStr)]
        string AdditionalData);
        
        /// <summary>
        /// oProjectItem is passed as an interface pointer to an EnvDTE project item, and iLine and
        /// iCol are 4-byte integers that name a position in it.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void BrowseInCodeAsked(
        [param: In()]
        [param: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.ProjectItem oProjectItem,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.I4)]
        int iLine,
        
        [param: In()]
        [param: MarshalAs(UnmanagedType.I4)]
        int iCol);
    }

    /// <summary>
    /// Uses the same parameter types and MarshalAs settings as MenuPopupAsked, so a method of this
    /// delegate type matches DispId 1. ComVisible(false) keeps the delegate out of anything
    /// exported to COM.
    /// </summary>
    [ComVisibleAttribute(false)]
    public delegate void __CCodeAnalyzer_MenuPopupAskedEventHandler([In()] [MarshalAs(UnmanagedType.R4)] float X, [In()] [MarshalAs(UnmanagedType.R4)] float Y, [In()] [MarshalAs(UnmanagedType.VariantBool)] bool Docked, [In()] [MarshalAs(UnmanagedType.VariantBool)] bool GroupByBoxVisible, [In()] [MarshalAs(UnmanagedType.I4)] int RowCount, [In()] [MarshalAs(UnmanagedType.VariantBool)] bool IsRowSelected, [In()] [MarshalAs(UnmanagedType.VariantBool)] bool CanRefresh, [In()] [MarshalAs(UnmanagedType.BStr)] string HitExtraInfo);
    
    [ComVisibleAttribute(false)]
    public delegate void __CCodeAnalyzer_OperationAskedEventHandler([In()] [MarshalAs(UnmanagedType.I2)] short CommandID, [In()] [MarshalAs(UnmanagedType.BStr)] string AdditionalData);
    
    [ComVisibleAttribute(false)]
    public delegate void __CCodeAnalyzer_BrowseInCodeAskedEventHandler([In()] [MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In()] [MarshalAs(UnmanagedType.I4)] int iLine, [In()] [MarshalAs(UnmanagedType.I4)] int iCol);
    
    /// <summary>
    /// Unlike the first interface, several members here take their arguments by reference, so
    /// values flow to the callee and back to the caller.
    /// </summary>
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("A92F50EA-DCC6-499A-B3D1-7DF65B3D8BBF")]
    public interface __DocCodeAnalyzer {
        
        /// <summary>
        /// Each argument is marked In and Out and passed by ref. The caller supplies position,
        /// flags, row count and a BSTR, and whatever the callee stores in them is marshaled back in
        /// the same formats.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void FindMenuPopupAsked(
        [In()] [MarshalAs(UnmanagedType.R4)] [Out()] ref float X,
        
        [In()] [MarshalAs(UnmanagedType.R4)] [Out()] ref float Y,
        
        [In()] [MarshalAs(UnmanagedType.VariantBool)] [Out()] ref bool GroupByBoxVisible,
        
        [In()] [MarshalAs(UnmanagedType.I4)] [Out()] ref int RowCount,
        
        [In()] [MarshalAs(UnmanagedType.VariantBool)] [Out()] ref bool IsRowSelected,
        
        [In()] [MarshalAs(UnmanagedType.BStr)] [Out()] ref string HitExtraInfo);
        
        /// <summary>
        /// GridExControl is marshaled as an IDispatch pointer in both directions, so the callee may
        /// replace the object the caller sees.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void FindSelectInCode(
        [In()] [MarshalAs(UnmanagedType.IDispatch)] [Out()] ref object GridExControl);
        
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void NewFindCA();
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Refresh();
        
        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void CollapseAll();
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ExpandAll();
        
        /// <summary>
        /// bState is a VARIANT_BOOL passed by reference, so the callee can read the current state
        /// and write a new one back.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Highlight([In()] [MarshalAs(UnmanagedType.VariantBool)] [Out()] ref bool bState);
        
        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ClearAll();
    }

    /// <summary>
    /// Mirrors FindMenuPopupAsked, including ref and the In/Out markings, so a handler sees the
    /// same by-reference arguments the interface member declares.
    /// </summary>
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_FindMenuPopupAskedEventHandler([In()] [MarshalAs(UnmanagedType.R4)] [Out()] ref float X, [In()] [MarshalAs(UnmanagedType.R4)] [Out()] ref float Y, [In()] [MarshalAs(UnmanagedType.VariantBool)] [Out()] ref bool GroupByBoxVisible, [In()] [MarshalAs(UnmanagedType.I4)] [Out()] ref int RowCount, [In()] [MarshalAs(UnmanagedType.VariantBool)] [Out()] ref bool IsRowSelected, [In()] [MarshalAs(UnmanagedType.BStr)] [Out()] ref string HitExtraInfo);
    
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_FindSelectInCodeEventHandler([In()] [MarshalAs(UnmanagedType.IDispatch)] [Out()] ref object GridExControl);
    
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_NewFindCAEventHandler();
    
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_RefreshEventHandler();
    
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_CollapseAllEventHandler();
    
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_ExpandAllEventHandler();
    
    /// <summary>
    /// Keeps bState as a by-reference VARIANT_BOOL to match Highlight at DispId 7.
    /// </summary>
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_HighlightEventHandler([In()] [MarshalAs(UnmanagedType.VariantBool)] [Out()] ref bool bState);
    
    [ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_ClearAllEventHandler();
}
