/*
 * Declares a dispatch-only COM interface with eight members: a popup menu request, a selection
 * request that carries a grid control object, a Highlight member taking a bool, and five
 * parameterless commands. Unlike __CCodeAnalyzer, the members that take arguments pass them by
 * reference in both directions. The receiver can therefore overwrite them, and the caller sees the
 * new values after the call returns. Each member is bound by its dispatch ID, so renumbering one
 * breaks any caller that invokes it by that ID.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport ties this declaration to an existing COM interface by the GUID below, and no
    /// managed implementation exists for it.
    /// </summary>
    [ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("41483C8C-B6A7-41F2-BD96-24033CF31F2A")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    public interface __DocCodeAnalyzer
    {
        
        /// <summary>
        /// Unlike MenuPopupAsked on __CCodeAnalyzer, this member has no Docked or CanRefresh
        /// argument. Each of its six values is in/out, so the handler may rewrite the position, the
        /// row count or HitExtraInfo.
        /// </summary>
        [DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void FindMenuPopupAsked([In()] [Out()] ref float X, [In()] [Out()] ref float Y, [In()] [Out()] ref bool GroupByBoxVisible, [In()] [Out()] ref int RowCount, [In()] [Out()] ref bool IsRowSelected, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        
        /// <summary>
        /// The control travels by reference as an IDispatch object, so the receiver may replace it
        /// with a different object or with null.
        /// </summary>
        [DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void FindSelectInCode([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        
        [DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void NewFindCA();
        
        [DispIdAttribute(4)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void Refresh();
        
        [DispIdAttribute(5)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void CollapseAll();
        
        [DispIdAttribute(6)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void ExpandAll();
        
        /// <summary>
        /// bState is in/out: the receiver gets the current value and may return a changed one
        /// through the same argument.
        /// </summary>
        [DispIdAttribute(7)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void Highlight([In()] [Out()] ref bool bState);
        
        /// <summary>
        /// Dispatch IDs 1 through 8 are each used once in this interface, and ClearAll takes the
        /// highest.
        /// </summary>
        [DispIdAttribute(8)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void ClearAll();
    }
}
