/*
 * Declares the event side of the solution explorer. __CSolutionExplorer is an IDispatch-only event
 * interface with DispIds 1 to 12, with one delegate per event whose parameters copy that event's
 * signature. The file also declares CSolutionExplorer and DocSolExplorer, interfaces bound by
 * CoClass to their classes so that C# new on either interface creates the COM object.
 */
namespace RalbeVel
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System;
    using EnvDTE;
    
    
    /// <summary>
    /// InterfaceType 2 is ComInterfaceType.InterfaceIsIDispatch, so events arrive through
    /// IDispatch::Invoke keyed by DispId. Member order does not matter here, but every DispId must
    /// match the id the source fires.
    /// </summary>
    [GuidAttribute("FEF36615-DE2F-461E-A75E-C45ED09C5F2B")]
    [InterfaceTypeAttribute(((System.Int16)(2)))]
	[TypeLibTypeAttribute(((System.Int16)(16) | (System.Int16)(128) | (System.Int16)(4096) ))]
	[ComImport()]
	public interface __CSolutionExplorer
	{
		[DispId(1)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void PopupAsked();

		/// <summary>
		/// Both objects, the image index and the text are in/out by ref, so a handler may write
		/// values back to the COM sender.
		/// </summary>
		[DispId(2)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void AddItemToWorkbench([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object piX,[In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object celX,[In, Out]  ref short ImageIndex,[In, Out, MarshalAs(UnmanagedType.BStr)]  ref string Text);

		[DispId(3)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void InsertCustomAttrClass();

		[DispId(4)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void InsertCustomExcClass();

		[DispId(5)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void ImplementInterface();

		[DispId(6)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void ImplementObjConstrDestr();

		[DispId(7)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void ImplementCommonObjOps();

		[DispId(8)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void ImplementMemberOverride();

		/// <summary>
		/// The clicked code element arrives by ref as an EnvDTE.CodeElement interface.
		/// </summary>
		[DispId(9)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void NodeClick([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement ceX);

		[DispId(10)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void EmptyAreaMenuAsked();

		/// <summary>
		/// All five arguments are in-only: the handler reads the flags, pane and node counts but
		/// cannot send values back.
		/// </summary>
		[DispId(11)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void NaviAreaMenuAsked([In] bool bIsNode,[In] short Pane,[In] short NodeType,[In] bool IsNodeMarked,[In] short PaneNodes);

		[DispId(12)]

		[PreserveSig()]
		[MethodImplAttribute(MethodImplOptions.InternalCall)] 
		void OptionsChanged();
	}
    
	/// <summary>
	/// Each delegate below is ComVisible(false) and used only on the managed side. Its parameter
	/// list, attributes included, must stay identical to the matching event method above.
	/// </summary>
	[ComVisible(false)]
    public delegate void __CSolutionExplorer_PopupAskedEventHandler();

	/// <summary>
	/// Mirrors AddItemToWorkbench, keeping the same four by-ref parameters and marshalling.
	/// </summary>
	[ComVisible(false)]
	public delegate void __CSolutionExplorer_AddItemToWorkbenchEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object piX,[In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object celX,[In, Out]  ref short ImageIndex,[In, Out, MarshalAs(UnmanagedType.BStr)]  ref string Text);

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_InsertCustomAttrClassEventHandler();

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_InsertCustomExcClassEventHandler();

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementInterfaceEventHandler();

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementObjConstrDestrEventHandler();

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementCommonObjOpsEventHandler();

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_ImplementMemberOverrideEventHandler();

	[ComVisible(false)]
	public delegate void __CSolutionExplorer_NodeClickEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.CodeElement ceX);

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_EmptyAreaMenuAskedEventHandler();

	[ComVisible(false)]
	public delegate void __CSolutionExplorer_NaviAreaMenuAskedEventHandler([In] bool bIsNode,[In] short Pane,[In] short NodeType,[In] bool IsNodeMarked,[In] short PaneNodes);

    [ComVisible(false)]
    public delegate void __CSolutionExplorer_OptionsChangedEventHandler();



    /// <summary>
    /// Shares its Guid with _CSolutionExplorer and adds the event interface. CoClass lets new
    /// CSolutionExplorer() create a CSolutionExplorerClass.
    /// </summary>
    [ComImport, CoClass(typeof(CSolutionExplorerClass))]
    [Guid("EE2E113D-2777-4748-AC89-A868ABFDFEE7")]
    public interface CSolutionExplorer : _CSolutionExplorer, __CSolutionExplorer_Event
    {
    }

    /// <summary>
    /// Binds new DocSolExplorer() to DocSolExplorerClass. It has a Guid of its own and only
    /// _DocSolExplorer as its base.
    /// </summary>
    [ComImport, Guid("EC3594B0-858F-4A28-BDFD-A66920501C46"), CoClass(typeof(DocSolExplorerClass))]
    [ComConversionLoss()]
    public interface DocSolExplorer : _DocSolExplorer
    {
    }
}
