namespace GalvaVan
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The quick tree's interop that AxtIntQkTree.cs's event providers and the designer explorer
    // (046) name and no file declares, written as the interop declares a component of this kind,
    // with the members the callers use. The source interfaces carry the IIDs the providers look up;
    // the IID of _CControlsTree and the CLSID are not known from any file and are this part's own.
    // Init's, AddComponent's and HandleCommand's refs carry no [In, Out]: a ref is in and out anyway, and Mono hands nothing in
    // through a ref marked [Out].

    /// <summary>
    /// Default interface of the quick tree tool window, with the members the designer explorer calls.
    /// </summary>
    [ComImport, Guid("F1EF0FD7-7B25-4F04-A100-3898995CEBDC")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CControlsTree
    {
        [DispId(0x68030000)]
        EnvDTE.ProjectItem ProjectItem
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x60030001)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM);

        [DispId(0x60030002)]
        void Create();

        [DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();

        [DispId(0x60030004)]
        void ShowWindow();

        [DispId(0x60030005)]
        void Shutdown();

        [DispId(0x60030006)]
        void Clear();

        [DispId(0x60030007)]
        bool HandleCommand([MarshalAs(UnmanagedType.BStr)] ref string CommandName);

        [DispId(0x60030008)]
        void ExecuteCommand([In, Out] ref short CommandID);

        [DispId(0x60030009)]
        void SelectInTree([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key);

        [DispId(0x6003000A)]
        void SaveState();

        [DispId(0x6003000B)]
        void RestoreState();

        [DispId(0x6003000C)]
        void AddComponent([MarshalAs(UnmanagedType.BStr)] ref string AssemblyName, [MarshalAs(UnmanagedType.BStr)] ref string ClassName, [MarshalAs(UnmanagedType.BStr)] ref string ControlType, [MarshalAs(UnmanagedType.BStr)] ref string ParentKey, [MarshalAs(UnmanagedType.BStr)] ref string Key, [MarshalAs(UnmanagedType.BStr)] ref string NodeText, ref bool TabStop, ref bool IsControl, [MarshalAs(UnmanagedType.IDispatch)] ref object Component);
    }

    /// <summary>
    /// The coclass interface callers declare and create: _CControlsTree joined with the events of
    /// __CControlsTree.
    /// </summary>
    [ComImport, Guid("F1EF0FD7-7B25-4F04-A100-3898995CEBDC"), CoClass(typeof(CControlsTreeClass))]
    public interface CControlsTree : _CControlsTree, __CControlsTree_Event
    {
    }

    [ComImport, Guid("78FE7AFA-8B48-4BEB-B6E2-7BABA47A744B")]
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("GalvaVan.__CControlsTree\0\0")]
    public class CControlsTreeClass : _CControlsTree, CControlsTree, __CControlsTree_Event
    {
        [DispId(0x68030000)]
        public virtual extern EnvDTE.ProjectItem ProjectItem
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM);

        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Create();

        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();

        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowWindow();

        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();

        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();

        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool HandleCommand([MarshalAs(UnmanagedType.BStr)] ref string CommandName);

        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExecuteCommand([In, Out] ref short CommandID);

        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SelectInTree([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Key);

        [DispId(0x6003000A), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveState();

        [DispId(0x6003000B), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RestoreState();

        [DispId(0x6003000C), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddComponent([MarshalAs(UnmanagedType.BStr)] ref string AssemblyName, [MarshalAs(UnmanagedType.BStr)] ref string ClassName, [MarshalAs(UnmanagedType.BStr)] ref string ControlType, [MarshalAs(UnmanagedType.BStr)] ref string ParentKey, [MarshalAs(UnmanagedType.BStr)] ref string Key, [MarshalAs(UnmanagedType.BStr)] ref string NodeText, ref bool TabStop, ref bool IsControl, [MarshalAs(UnmanagedType.IDispatch)] ref object Component);

        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CControlsTree_ExecuteCommandAskedEventHandler ExecuteCommandAsked;
    }

    /// <summary>
    /// Source interface of the tool window: it asks its host to run a command on the selected node.
    /// </summary>
    [ComImport, Guid("3ED1C035-2B1A-4F1A-A30F-1987EDBCC39B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CControlsTree
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ExecuteCommandAsked([In, Out] ref short CommandID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ExtraArgs);
    }

    [ComVisible(false)]
    public delegate void __CControlsTree_ExecuteCommandAskedEventHandler([In, Out] ref short CommandID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ExtraArgs);

    /// <summary>
    /// The managed events of __CControlsTree; the runtime hands each subscription to
    /// __CControlsTree_EventProvider.
    /// </summary>
    // Mono has no event providers: it calls the component's own implementation of this interface, found by the Guid.
    [ComEventInterface(typeof(__CControlsTree), typeof(__CControlsTree_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("D4E52168-5790-4D41-8005-EF617BDA2FB3")]
    public interface __CControlsTree_Event
    {
        event __CControlsTree_ExecuteCommandAskedEventHandler ExecuteCommandAsked;
    }

    internal sealed partial class __CControlsTree_EventProvider
    {
        event __CControlsTree_ExecuteCommandAskedEventHandler __CControlsTree_Event.ExecuteCommandAsked { add { add_ExecuteCommandAsked(value); } remove { remove_ExecuteCommandAsked(value); } }
    }

    /// <summary>
    /// Sink advised on the connection point for one subscription: it forwards the event to the
    /// delegate it holds, and drops it when none is set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __CControlsTree_SinkHelper : __CControlsTree
    {
        public int m_dwCookie;
        public __CControlsTree_ExecuteCommandAskedEventHandler m_ExecuteCommandAskedDelegate;

        internal __CControlsTree_SinkHelper()
        {
            m_dwCookie = 0;
            m_ExecuteCommandAskedDelegate = null;
        }

        public void ExecuteCommandAsked(ref short CommandID, ref string ExtraArgs)
        {
            if (m_ExecuteCommandAskedDelegate != null)
                m_ExecuteCommandAskedDelegate(ref CommandID, ref ExtraArgs);
        }
    }

    /// <summary>
    /// Source interface of the tree document inside the tool window; its nodes are the common
    /// controls' tree nodes, as in the explorer's document (069).
    /// </summary>
    [ComImport, Guid("82A69AB6-8455-48D1-ADFA-176418F8102B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocControlsTree
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ExecuteCommandAsked([In, Out] ref short CommandID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ExtraArgs);

        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void NodeDblClick([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void NodeClick([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);
    }

    [ComVisible(false)]
    public delegate void __DocControlsTree_ExecuteCommandAskedEventHandler([In, Out] ref short CommandID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ExtraArgs);

    [ComVisible(false)]
    public delegate void __DocControlsTree_NodeDblClickEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

    [ComVisible(false)]
    public delegate void __DocControlsTree_NodeClickEventHandler([In, MarshalAs(UnmanagedType.Interface)] MsComCtl.EvleVia.Node Node);

    /// <summary>
    /// The managed events of __DocControlsTree; the runtime hands each subscription to
    /// __DocControlsTree_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocControlsTree), typeof(__DocControlsTree_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocControlsTree_Event
    {
        event __DocControlsTree_ExecuteCommandAskedEventHandler ExecuteCommandAsked;
        event __DocControlsTree_NodeDblClickEventHandler NodeDblClick;
        event __DocControlsTree_NodeClickEventHandler NodeClick;
    }

    internal sealed partial class __DocControlsTree_EventProvider
    {
        event __DocControlsTree_ExecuteCommandAskedEventHandler __DocControlsTree_Event.ExecuteCommandAsked { add { add_ExecuteCommandAsked(value); } remove { remove_ExecuteCommandAsked(value); } }
        event __DocControlsTree_NodeDblClickEventHandler __DocControlsTree_Event.NodeDblClick { add { add_NodeDblClick(value); } remove { remove_NodeDblClick(value); } }
        event __DocControlsTree_NodeClickEventHandler __DocControlsTree_Event.NodeClick { add { add_NodeClick(value); } remove { remove_NodeClick(value); } }
    }

    /// <summary>
    /// Sink advised on the document's connection point for one subscription: it forwards each event
    /// to the delegate it holds, and drops it when none is set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __DocControlsTree_SinkHelper : __DocControlsTree
    {
        public int m_dwCookie;
        public __DocControlsTree_ExecuteCommandAskedEventHandler m_ExecuteCommandAskedDelegate;
        public __DocControlsTree_NodeDblClickEventHandler m_NodeDblClickDelegate;
        public __DocControlsTree_NodeClickEventHandler m_NodeClickDelegate;

        internal __DocControlsTree_SinkHelper()
        {
            m_dwCookie = 0;
            m_ExecuteCommandAskedDelegate = null;
            m_NodeDblClickDelegate = null;
            m_NodeClickDelegate = null;
        }

        public void ExecuteCommandAsked(ref short CommandID, ref string ExtraArgs)
        {
            if (m_ExecuteCommandAskedDelegate != null)
                m_ExecuteCommandAskedDelegate(ref CommandID, ref ExtraArgs);
        }

        public void NodeDblClick(MsComCtl.EvleVia.Node Node)
        {
            if (m_NodeDblClickDelegate != null)
                m_NodeDblClickDelegate(Node);
        }

        public void NodeClick(MsComCtl.EvleVia.Node Node)
        {
            if (m_NodeClickDelegate != null)
                m_NodeClickDelegate(Node);
        }
    }
}
