/*
 * Declares a COM interface for an external analyzer component that shows results in a grid, where
 * callers can group, sort and pick columns, load, save and print layouts, select a result in code,
 * and switch highlighting. All members are interop stubs, so their behaviour lives in the COM
 * object behind the GUID.
 */
namespace MeldeZa
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// As with any ComImport interface, member order fixes the vtable layout, so declarations must
    /// stay in this order and keep their DispIds for late-bound calls.
    /// </summary>
    [TypeLibTypeAttribute(((short)(4304)))]
    [GuidAttribute("76D6DF7F-504E-490F-A43A-11F402B73D20")]
    [ComImport()]
    public interface _DocCodeAnalyzer
    {
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809344)]
        void ChangeGroupByBoxVisible();
        
        /// <summary>
        /// A ref parameter marshaled both In and Out lets the COM method write a new value back
        /// into the caller's variable, so ColIndex can differ after the call.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809345)]
        void GroupByThisColumn([In()] [Out()] ref short ColIndex);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809346)]
        bool IsGridRecordSelected();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809347)]
        void GridSetGroupExpandedState([In()] [Out()] ref bool ExpandedState);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809348)]
        void SelectInCode();
        
        /// <summary>
        /// EmptyGrid is optional, so a caller that omits it passes false through
        /// DefaultParameterValue, and both strings travel as BSTR in each direction.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809349)]
        void LoadLayout([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In()] [Out()] [Optional()] [DefaultParameterValue(false)] ref bool EmptyGrid);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809350)]
        void PrintPreview([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string Title, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string Header);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809351)]
        void RefetchGridEx();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809352)]
        void RemoveGroup([In()] [Out()] ref short GroupIndex);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809354)]
        void Resize();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809355)]
        void SaveLayout();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809356)]
        void Grid_GroupBy();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809357)]
        void Grid_ShowFields();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809358)]
        void Grid_Sort();
        
        /// <summary>
        /// The visible columns come back as a single BSTR whose format is set by the
        /// implementation.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809369)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809370)]
        void DeleteAllResults();
        
        /// <summary>
        /// GetHighlightState reads the current flag, while SetHighlightState takes its value by
        /// reference, so the implementation may also write back into bState.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809371)]
        bool GetHighlightState();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809372)]
        void SetHighlightState([In()] [Out()] ref bool bState);
    }
}
