/*
 * Declares the managed view of a COM component. It has two parts: a hidden interface listing grid,
 * grouping, layout, printing and toolbar operations, and a ComImport class whose extern members
 * forward each call to the COM object at run time. Creating DocDesignerAnalyzerClass with new
 * makes the runtime activate the COM object, using the class Guid as its CLSID. Calls are then
 * matched to the COM side by DispId values. The class repeats every member of the interface with
 * the same DispId and the same signature, so a call means the same thing through either
 * declaration.
 */
namespace EvriVel{
    
    
    /// <summary>
    /// FHidden hides the interface from type library browsers. The Guid is its IID, and ComImport
    /// marks the interface as defined by the COM side, so member order and DispIds here must match
    /// that definition rather than being chosen freely in C#.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.GuidAttribute("2A9ADEAF-2762-455E-9084-DF555927E6B7")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface DocDesignerAnalyzer___v0 {
        
        /// <summary>
        /// DispIds are the numbers a late-bound IDispatch caller uses to select a member. Renaming
        /// a member keeps the call working, but changing its DispId sends the call to a different
        /// member or to none.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        void ChangeGroupByBoxVisible();
        
        /// <summary>
        /// Passing by ref means the argument must be a variable, and the COM side may write a new
        /// value back into it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        void GroupByThisColumn(ref short ColIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        bool IsGridRecordSelected();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        void GridSetGroupExpandedState(ref bool ExpandedState);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        void SelectInCode();
        
        /// <summary>
        /// LayoutName is marshaled as a BSTR by reference. EmptyGrid is marked optional with a
        /// recorded default of true, which COM callers that leave the argument out receive.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        void LoadLayout([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string LayoutName, [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool EmptyGrid);
        
        /// <summary>
        /// Both strings are converted to BSTRs for the call. Because they are passed by reference,
        /// any change the COM side makes is copied back into the caller's variables.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        void PrintPreview([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Title, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Header);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        void RefetchGridEx();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        void RemoveGroup(ref short GroupIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        void Resize();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        void SaveLayout();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        void Grid_GroupBy();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        void Grid_ShowFields();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        void Grid_Sort();
        
        /// <summary>
        /// The returned BSTR is converted into a managed string. The layout of its contents comes
        /// from the COM object and is not described by this declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809370)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809371)]
        void DeleteAllResults();

        /// <summary>
        /// Like the other bool parameters this one is passed by reference, so the caller needs a
        /// variable rather than a literal.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809384)]
        void SetToolbarSkin(ref bool isVS11);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809397)]
        void UpdateGridVisuals();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809398)]
        void UpdateCommandbarVisuals();
    }
    
    /// <summary>
    /// This Guid is the CLSID used to activate the COM object. ClassInterfaceType.None stops the
    /// runtime from generating a class interface, so members are reached through the listed
    /// interfaces. ComSourceInterfaces gives the event interface by its full name in a string
    /// ending with two null characters, which is how that attribute ends its list.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("BC7961C1-0959-4D6A-9E4E-66F67F57270B")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("EvriVel.__DocDesignerAnalyzer\0\0")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class DocDesignerAnalyzerClass : _DocDesignerAnalyzer, DocDesignerAnalyzer, __DocDesignerAnalyzer_Event {
        
        /// <summary>
        /// extern together with InternalCall means the member has no C# body, and the runtime
        /// routes the call to the wrapped COM object. virtual allows a derived class to override a
        /// member.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ChangeGroupByBoxVisible();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void GroupByThisColumn(ref short ColIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool IsGridRecordSelected();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void GridSetGroupExpandedState(ref bool ExpandedState);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SelectInCode();
        
        /// <summary>
        /// The parameter attributes repeat those on the interface member, so marshaling is the same
        /// whichever declaration a call goes through.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void LoadLayout([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string LayoutName, [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool EmptyGrid);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void PrintPreview([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Title, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Header);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RefetchGridEx();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void RemoveGroup(ref short GroupIndex);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Resize();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SaveLayout();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Grid_GroupBy();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Grid_ShowFields();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Grid_Sort();
        
        /// <summary>
        /// The return attribute must match the interface's, otherwise the string would be marshaled
        /// differently depending on the reference type used to make the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809370)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809371)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DeleteAllResults();

        [System.Runtime.InteropServices.DispIdAttribute(1610809384)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetToolbarSkin(ref bool isVS11);
        
        [System.Runtime.InteropServices.DispIdAttribute(1610809397)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void UpdateGridVisuals();
        
        /// <summary>
        /// The last member keeps the same DispId as its interface counterpart; adding members to
        /// either declaration needs matching entries and DispIds in both.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809398)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void UpdateCommandbarVisuals();
    }
}
