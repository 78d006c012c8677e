/*
 * Declares the COM-side contracts of a solution explorer control: a dual interface reached by
 * dispatch ID, two interfaces for a tree view hosted in a document, an outgoing event interface
 * the control calls back on, and one managed delegate per event. The managed types hold no state;
 * every call is forwarded by the runtime to the underlying COM object, which matches members by
 * the DispId numbers given here. Those numbers, the parameter order and the marshaling attributes
 * therefore have to stay as they are for a call to reach the intended member.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ObneMex
{
    /// <summary>ActiveX - CSolutionExplorer</summary>
    [ComImport]
    [TypeLibType(((short)(4304)))]
    [Guid("3d5c877f-31d3-4669-b888-b6687bab332a")]
    public interface _CSolutionExplorer
    {
        [DispId(1745027216)]
        bool SyncSelection { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// Shares its DispId with the SyncSelection getter above, so both address one COM property;
        /// writing is a plain method that takes the new value by reference, not a C# setter.
        /// </summary>
        [DispId(1745027216), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        void set_SyncSelection([In, Out] ref bool p0);
        [DispId(1610809489)]
        void ForceSyncSelection();
        
        [DispId(1610809490)]
        void Rebuild([MarshalAs(UnmanagedType.VariantBool)] ref bool RefreshOperation);
        
        [DispId(1610809491)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object ImageList();
        
        /// <summary>
        /// Every argument except the code engine is passed by reference, so the control may replace
        /// any of the caller's variables; the code engine is In only and by value, so the caller's
        /// reference is never swapped.
        /// </summary>
        [DispId(1610809492)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDte, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [MarshalAs(UnmanagedType.Interface), In] CyvaTor.CCodeEngine oCodeEngine);
        
        [DispId(1610809493)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        
        [DispId(1610809494)]
        void ShowWindow();
        
        [DispId(1610809495)]
        void Shutdown();
        
        [DispId(1610809496)]
        bool IsVisible();
        
        /// <summary>
        /// The command number is a 16-bit value passed by reference, and Data is marked Optional,
        /// so callers may leave it out.
        /// </summary>
        [DispId(1610809497)]
        void ExecuteCommand(ref short CommandID, [In, MarshalAs(UnmanagedType.IDispatch), Optional, IDispatchConstant]object Data);
        
        [DispId(1610809498)]
        void SyncronizeWithCodeWindow([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Window wndX);
        
        [DispId(1610809499)]
        bool HandleCommand(ref string CommandName);
    }
    
    /// <summary>
    /// ActiveX - CDocSolExplorer, the treeview object that shows the project hierarchy, inside a Document
    /// </summary>
    [ComImport]
    [Guid("ead8171b-7d57-4160-9e47-bbced33464f8")]
    [TypeLibType(((short)(4304)))]
    [ComConversionLoss()]
    public interface _DocSolExplorer
    {
        /// <summary>
        /// Pressed is Optional with a default of true, so a C# caller can leave it out and true is
        /// sent; all three arguments are in/out, so the control may write values back into them.
        /// </summary>
        [DispId(1610809711)]
        void SetToolbarButtonVisibility([In, Out]ref short WhichButton, [In, Out]ref bool bVisible, [In, Out, Optional, DefaultParameterValue(true)]ref bool Pressed);
        
        [DispId(1610809712)]
        void Resize();

        [DispId(1610809756)]
        void ExpandOrCollapseAllProjects([In, Out]ref bool Expand);

        [DispId(1610809757)]
        void SetControlsState();

        [DispId(1610809758)]
        void ToggleResultPanes();
    }
    
    /// <summary>
    /// Adds getters for inner objects and a setter for a collection. The five methods it shares
    /// with _DocSolExplorer carry the same DispIds, so a call through either interface names the
    /// same dispatch member.
    /// </summary>
    [ComImport, Guid("aaa7c39a-8f83-45e1-aa0b-0d775094838d")]
    [ComConversionLoss()]
    [TypeLibType(((short)(16)))]
    public interface DocSolExplorer___v0
    {
        /// <summary>
        /// Only a setter is declared for ColDTEItems. The value is typed as object, marshaled as
        /// IDispatch and passed by reference, so the control can write back the caller's reference.
        /// </summary>
        [DispId(1745027438), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        void set_ColDTEItems([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object p0);
        
        [DispId(1610809711)]
        void SetToolbarButtonVisibility([In, Out]ref short WhichButton, [In, Out]ref bool bVisible, [In, Out, Optional, DefaultParameterValue(true)]ref bool Pressed);
        
        /// <summary>
        /// IML, DSXP, TVW, TreeContainer and NaviPanesCTL each return a bare IDispatch typed as
        /// object. Callers must cast it to a known interface or use late binding.
        /// </summary>
        [DispId(1745027437)]
        object IML {[DispId(1745027437), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.IDispatch)]get; }
        
        [DispId(1745027436)]
        object DSXP {[DispId(1745027436), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.IDispatch)]get; }
        
        [DispId(1610809712)]
        void Resize();
        
        [DispId(1745027435)]
        object TVW {[DispId(1745027435), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.IDispatch)]get; }
        
        [DispId(1745027434)]
        object TreeContainer {[DispId(1745027434), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.IDispatch)]get; }
        
        [DispId(1610809756)]
        void ExpandOrCollapseAllProjects([In, Out]ref bool Expand);

        [DispId(1610809757)]
        void SetControlsState();

        [DispId(1610809758)]
        void ToggleResultPanes();
        
        [DispId(1745027432)]
        object NaviPanesCTL {[DispId(1745027432), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.IDispatch)]get; }
    }
    
    /// <summary>_CSolutionExplorer Events interface</summary>
    [ComImportAttribute()]
    [GuidAttribute("ea8a4501-a7e9-4383-82fd-94ab4cdd0274")]
    [TypeLibTypeAttribute(((short)(4240)))]
    [InterfaceTypeAttribute(((short)(2)))]
    public interface __CSolutionExplorer
    {
        /// <summary>
        /// The control raises events by these numbers, 1 through 10, so an implementing sink is
        /// matched by DispId and not by method name.
        /// </summary>
        [DispId(1)]
        void EmptyAreaMenuAsked();

        [DispId(2)]
        void NaviAreaMenuAsked([MarshalAs(UnmanagedType.VariantBool), In]bool bIsNode, [In]short Pane, [In]short NodeType, [MarshalAs(UnmanagedType.VariantBool), In]bool IsNodeMarked, [In]short PaneNodes);
        
        [DispId(3)]
        void InsertCustomAttrClass();
        
        [DispId(4)]
        void InsertCustomExcClass();
        
        [DispId(5)]
        void ImplementInterface();
        
        [DispId(6)]
        void ImplementObjConstrDestr();
        
        [DispId(7)]
        void ImplementCommonObjOps();
        
        [DispId(8)]
        void ImplementMemberOverride();
        
        /// <summary>
        /// The code element is passed in/out by reference, so a value a handler assigns to ceX
        /// travels back through that reference.
        /// </summary>
        [DispId(9)]
        void NodeClick([MarshalAs(UnmanagedType.Interface), In, Out]ref EnvDTE.CodeElement ceX);
        
        [DispId(10)]
        void OptionsChanged();
    }

    /// <summary>
    /// Each delegate below mirrors one event method of __CSolutionExplorer, with the same
    /// parameters and marshaling. ComVisible(false) keeps them out of any type library exported
    /// from this assembly.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_EmptyAreaMenuAskedEventHandler();
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementCommonObjOpsEventHandler();
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementInterfaceEventHandler();
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementMemberOverrideEventHandler();
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementObjConstrDestrEventHandler();
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_InsertCustomAttrClassEventHandler();
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_InsertCustomExcClassEventHandler();
    
    /// <summary>
    /// Keeps the VariantBool marshaling of the two flags, so they convert to bool in the same way
    /// as in the event method.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_NaviAreaMenuAskedEventHandler([MarshalAs(UnmanagedType.VariantBool), In]bool bIsNode, [In]short Pane, [In]short NodeType, [MarshalAs(UnmanagedType.VariantBool), In]bool IsNodeMarked, [In]short PaneNodes);
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_NodeClickEventHandler([MarshalAs(UnmanagedType.Interface), In, Out]ref EnvDTE.CodeElement ceX);
    
    [ComVisible(false)]
    public delegate void __CSolutionExplorer_OptionsChangedEventHandler();
}
