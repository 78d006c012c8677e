/*
 * Declares managed wrappers for two COM classes so that .NET code can create them and call their
 * members. No method has a managed body: the runtime forwards each call to the COM object, passing
 * ints as 4-byte integers, shorts as 2-byte integers and strings as BSTRs. CGrammarClass works on
 * nodes that are plain int values. Parse receives an EnvDTE.CodeElement, and the navigation and
 * query members take an int node and return ints or strings, so a value returned by one member can
 * be passed to another. DocCodeAnalyzerClass mostly takes no arguments or passes values by
 * reference, and it also exposes an event source.
 */
namespace MeldeZa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// TypeLibType value 2 is TypeLibTypeFlags.FCanCreate, which marks the class as creatable.
    /// Together with ComImport and the Guid, using new on this class asks COM to create the object
    /// registered under that CLSID. If nothing is registered there, creation throws a COMException.
    /// </summary>
    [TypeLibType(((short)(2)))]
    [Guid("12CDA2D9-D7D8-4E69-8820-3D81398A99DC")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class CGrammarClass : _CGrammar, CGrammar
    {
        
        /// <summary>
        /// DispId values must match the server's type library, because late-bound callers use them
        /// to choose the member. Changing one sends the call to a different member or makes it
        /// fail. InternalCall with MethodCodeType.Runtime means the runtime supplies the call
        /// itself, so none of these members can be given a managed body.
        /// </summary>
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Init();
        
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Shutdown();
        
        /// <summary>
        /// The language string is sent as a BSTR copy. The int result comes back unchanged, and its
        /// meaning is decided by the COM object, not by this wrapper.
        /// </summary>
        [DispId(1610809367)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int SetGrammar([In()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] string sLanguage);
        
        /// <summary>
        /// The CodeElement is passed as an interface pointer, so the server receives the same COM
        /// object the caller holds rather than a copy of its data.
        /// </summary>
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int Parse([In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] EnvDTE.CodeElement ceX);

        /// <summary>
        /// Node arguments and results here are plain 32-bit ints. The managed side checks no range,
        /// so any int, including zero or a negative value, reaches the server as given.
        /// </summary>
        [DispId(1610809371)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetParent([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetGrandParent([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValue([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        /// <summary>
        /// GetChild takes both a node and a child index. The wrapper does not check the index
        /// against GetNumChildren, so every bounds rule is applied on the COM side.
        /// </summary>
        [DispId(1610809374)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetChild([In()] [MarshalAs(UnmanagedType.I4)] int iNode, [In()] [MarshalAs(UnmanagedType.I4)] int iChildIndex);
        
        [DispId(1610809375)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetNumChildren([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        /// <summary>
        /// Unlike GetNodeSymbolID below, this takes a symbol name string rather than a node.
        /// </summary>
        [DispId(1610809376)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetSymbolID([In()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] string SymbolName);
        
        [DispId(1610809377)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetNodeSymbolID([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809378)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetNodeIndex([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809379)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSymbolName([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809380)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetLine([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809381)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetCol([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809382)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetEndLine([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809383)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetPrevSibling([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        [DispId(1610809384)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int GetNextSibling([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
        
        /// <summary>
        /// The wrapper holds no fields, so anything kept between a StartSearch call and later
        /// FindNext calls is held by the COM object itself.
        /// </summary>
        [DispId(1610809385)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int StartSearch([In()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] string ClauseName);
        
        [DispId(1610809386)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern int FindNext([In()] [MarshalAs(UnmanagedType.I4)] int iNode);
    }
    
    /// <summary>
    /// ComSourceInterfaces names __DocCodeAnalyzer as the event source, with the name list ended by
    /// a double null as the attribute's format requires. Implementing __DocCodeAnalyzer_Event lets
    /// managed code attach event handlers, which the runtime connects to the COM object's
    /// connection point.
    /// </summary>
    [Guid("5D66AF01-BA5E-4D59-BE25-06DD1A0014B7")]
    [ComSourceInterfaces("MeldeZa.__DocCodeAnalyzer\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class DocCodeAnalyzerClass : _DocCodeAnalyzer, DocCodeAnalyzer, __DocCodeAnalyzer_Event
    {
        
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ChangeGroupByBoxVisible();
        
        /// <summary>
        /// The ref parameter is marked In and Out, so its value is sent to the server and any
        /// change the server makes is copied back. Because of this, callers must pass a variable
        /// and not a constant.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void GroupByThisColumn([In(), Out()] [MarshalAs(UnmanagedType.I2, SafeArraySubType=VarEnum.VT_EMPTY)] ref short ColIndex);
        
        /// <summary>
        /// With no MarshalAs, the bool result uses the COM interop default, a VARIANT_BOOL.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool IsGridRecordSelected();
        
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void GridSetGroupExpandedState([In(), Out()] ref bool ExpandedState);
        
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SelectInCode();
        
        /// <summary>
        /// EmptyGrid is optional and defaults to false, so a caller that leaves it out sends false.
        /// LayoutName is sent as a BSTR and copied back after the call.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void LoadLayout([In(), Out()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] ref string LayoutName, [Optional()] [DefaultParameterValue(false)] [In(), Out()] ref bool EmptyGrid);
        
        /// <summary>
        /// Both strings go by reference as BSTRs, so the server may change either one and the
        /// caller sees the new values.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void PrintPreview([In(), Out()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] ref string Title, [In(), Out()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] ref string Header);
        
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RefetchGridEx();
        
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RemoveGroup([In(), Out()] [MarshalAs(UnmanagedType.I2, SafeArraySubType=VarEnum.VT_EMPTY)] ref short GroupIndex);
        
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Resize();
        
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SaveLayout();
        
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Grid_GroupBy();
        
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Grid_ShowFields();
        
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Grid_Sort();
        
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
        
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DeleteAllResults();
        
        /// <summary>
        /// GetHighlightState and SetHighlightState read and write the same state through the COM
        /// object. The setter takes its bool by reference, so the caller must pass a variable.
        /// </summary>
        [DispId(1610809371)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool GetHighlightState();
        
        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetHighlightState([In(), Out()] ref bool bState);
    }
}
