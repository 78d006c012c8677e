/*
 * Declares the managed COM interop types for the designer analyzer object and its document. The
 * two IDispatch source interfaces define the events by DispId, and one handler delegate per event
 * method mirrors those methods argument for argument. The managed event interfaces tie the
 * analyzer's events to their provider, and the dual interface _CDesignerAnalyzer has eleven
 * methods with a creatable class behind it. Event add and remove on CDesignerAnalyzerClass reach
 * __CDesignerAnalyzer_EventProvider through __CDesignerAnalyzer_Event. Each provider's Finalize
 * unadvises the sinks and clears its connection point under its lock.
 */
namespace LorleRel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Events of CDesignerAnalyzer, as EvriVel.__CDesignerAnalyzer declares them; the IID is the one
    /// __CDesignerAnalyzer_EventProvider asks the connection point for.
    /// </summary>
    [ComImport, Guid("FC62ABBB-23D8-4FFD-9396-2A51974927C9"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __CDesignerAnalyzer
    {
        /// <summary>
        /// InterfaceIsIDispatch means the object fires each event through IDispatch::Invoke with a
        /// DispId. DispIds 1 to 4 decide which method a call lands in, so renaming or reordering
        /// methods changes nothing, but changing a DispId does. The eight MenuPopupAsked arguments
        /// are by value, so nothing a handler does flows back.
        /// </summary>
        [DispId(1), PreserveSig]
        void MenuPopupAsked([In] float X, [In] float Y, [In] bool Docked, [In] bool GroupByBoxVisible, [In] int RowCount, [In] bool IsRowSelected, [In] bool CanRefresh, [In, MarshalAs(UnmanagedType.BStr)] string HitExtraInfo);
        /// <summary>
        /// A 16-bit command id and a BSTR. The id has the same type that ExecuteCommand,
        /// PrepareOperation and FinishOperation take.
        /// </summary>
        [DispId(2), PreserveSig]
        void OperationAsked([In] short CommandID, [In, MarshalAs(UnmanagedType.BStr)] string AdditionalData);
        /// <summary>
        /// The project item crosses as an interface pointer and the control name as a BSTR.
        /// </summary>
        [DispId(3), PreserveSig]
        void BrowseInCodeAsked([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In, MarshalAs(UnmanagedType.BStr)] string ControlName);
        /// <summary>
        /// Two control names, delivered in the order the object passes them.
        /// </summary>
        [DispId(4), PreserveSig]
        void BrowseInCodeDiffSize([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In, MarshalAs(UnmanagedType.BStr)] string ControlName1, [In, MarshalAs(UnmanagedType.BStr)] string ControlName2);
    }

    /// <summary>
    /// Events of the analyzer document, as EvriVel.__DocDesignerAnalyzer declares them; the IID is the
    /// one __DocDesignerAnalyzer_EventProvider asks the connection point for.
    /// </summary>
    [ComImport, Guid("AE52AAF7-D2EC-4058-94B5-1A964E61EB1E"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __DocDesignerAnalyzer
    {
        /// <summary>
        /// Every argument is ref with In and Out. A handler can change the position, flags, row
        /// count or HitExtraInfo, and the changed values are marshaled back to the firing object.
        /// </summary>
        [DispId(1), PreserveSig]
        void FindMenuPopupAsked([In, Out] ref float X, [In, Out] ref float Y, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// GridExControl is passed by reference as IDispatch, so the handler may hand back a
        /// different object in its place.
        /// </summary>
        [DispId(2), PreserveSig]
        void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        /// <summary>
        /// NewFindDA, Refresh, CollapseAll, ExpandAll and ClearAll take no arguments and use
        /// DispIds 3 to 7 in that order, so a handler learns only that the event fired.
        /// </summary>
        [DispId(3), PreserveSig]
        void NewFindDA();
        [DispId(4), PreserveSig]
        void Refresh();
        [DispId(5), PreserveSig]
        void CollapseAll();
        [DispId(6), PreserveSig]
        void ExpandAll();
        [DispId(7), PreserveSig]
        void ClearAll();
    }

    /// <summary>
    /// Each handler delegate carries the parameter list and marshaling of the source method of the
    /// same name. ComVisible(false) keeps them out of the exported type library.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CDesignerAnalyzer_MenuPopupAskedEventHandler([In] float X, [In] float Y, [In] bool Docked, [In] bool GroupByBoxVisible, [In] int RowCount, [In] bool IsRowSelected, [In] bool CanRefresh, [In, MarshalAs(UnmanagedType.BStr)] string HitExtraInfo);
    [ComVisible(false)]
    public delegate void __CDesignerAnalyzer_OperationAskedEventHandler([In] short CommandID, [In, MarshalAs(UnmanagedType.BStr)] string AdditionalData);
    [ComVisible(false)]
    public delegate void __CDesignerAnalyzer_BrowseInCodeAskedEventHandler([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In, MarshalAs(UnmanagedType.BStr)] string ControlName);
    [ComVisible(false)]
    public delegate void __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In, MarshalAs(UnmanagedType.BStr)] string ControlName1, [In, MarshalAs(UnmanagedType.BStr)] string ControlName2);
    /// <summary>
    /// The ref parameters carry over from FindMenuPopupAsked, so assigning to them inside a handler
    /// changes what goes back to the object.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_FindMenuPopupAskedEventHandler([In, Out] ref float X, [In, Out] ref float Y, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
    /// <summary>
    /// No-argument delegates for the five notification methods of __DocDesignerAnalyzer.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_NewFindDAEventHandler();
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_RefreshEventHandler();
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_CollapseAllEventHandler();
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_ExpandAllEventHandler();
    [ComVisible(false)]
    public delegate void __DocDesignerAnalyzer_ClearAllEventHandler();

    /// <summary>
    /// ComEventInterface pairs this managed interface with the IDispatch source interface above and
    /// with the provider class that implements add and remove. It is not visible to COM, so its
    /// event order is no COM layout.
    /// </summary>
    [ComEventInterface(typeof(__CDesignerAnalyzer), typeof(__CDesignerAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("6E0B4C2D-91A7-4F35-B8E2-3C7D5A9F1046")]
    public interface __CDesignerAnalyzer_Event
    {
        event __CDesignerAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        event __CDesignerAnalyzer_OperationAskedEventHandler OperationAsked;
        event __CDesignerAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
        event __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler BrowseInCodeDiffSize;
    }

    /// <summary>
    /// Declares no events, so none of the __DocDesignerAnalyzer delegates is attached as a C# event
    /// through it.
    /// </summary>
    [ComEventInterface(typeof(__DocDesignerAnalyzer), typeof(__DocDesignerAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocDesignerAnalyzer_Event
    {
    }

    /// <summary>
    /// The designer analyzer: Init (or InitForOption for its options dialog) hands it the IDE and
    /// the settings and databases, ProblemFound adds a finding to its results pane, the other
    /// members drive that pane; written from the calls its callers make. The IIDs and CLSID are not
    /// in the files, so the GUIDs are new.
    /// </summary>
    [ComImport, Guid("8102F3A4-6AF1-4233-9764-E7871C9E172D")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDesignerAnalyzer
    {
        /// <summary>
        /// The IDE arrives as EnvDTE.DTE and the two settings objects as SolvaRen.CAppSettings,
        /// HKCU first by their names. The DAO workspace and database follow, and then EmptyGrid,
        /// which COM interop sends as a VARIANT_BOOL. Calls to this imported dual interface go
        /// through its vtable, so members must stay in this order with DispIds rising from
        /// 0x60030000.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        void Init([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn AddInObject, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKCU, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKLM, [In, MarshalAs(UnmanagedType.Interface)] DAO.Workspace WorkspaceObject, [In, MarshalAs(UnmanagedType.Interface)] DAO.Database dbTeam, [In] bool EmptyGrid);

        /// <summary>
        /// Same first six arguments as Init in the same order, with no EmptyGrid.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        void InitForOption([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn AddInObject, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKCU, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKLM, [In, MarshalAs(UnmanagedType.Interface)] DAO.Workspace WorkspaceObject, [In, MarshalAs(UnmanagedType.Interface)] DAO.Database dbTeam);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        void Shutdown();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        void CallDesignerAnalyzerOptions();

        /// <summary>
        /// The bool result is read from a VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        bool GetOption();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        void ShowResults();

        /// <summary>
        /// The window comes back as an interface pointer wrapped for managed use.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();

        /// <summary>
        /// CommandID is a 16-bit short, so it ranges from -32768 to 32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        void ExecuteCommand([In] short CommandID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        void PrepareOperation([In] short CommandID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        void FinishOperation([In] short CommandID);

        /// <summary>
        /// Seven BSTRs taken by position, so swapped arguments still compile and reach the object
        /// in each other's slots. This is the last member, at DispId 0x6003000A.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000A)]
        void ProblemFound([In, MarshalAs(UnmanagedType.BStr)] string ProjectName, [In, MarshalAs(UnmanagedType.BStr)] string ProjectItemName, [In, MarshalAs(UnmanagedType.BStr)] string ProjectItemPath, [In, MarshalAs(UnmanagedType.BStr)] string Category, [In, MarshalAs(UnmanagedType.BStr)] string Text, [In, MarshalAs(UnmanagedType.BStr)] string Severity, [In, MarshalAs(UnmanagedType.BStr)] string ControlName);
    }

    /// <summary>
    /// Same IID as _CDesignerAnalyzer. CoClass makes new CDesignerAnalyzer() create
    /// CDesignerAnalyzerClass and return this combined view of methods and events.
    /// </summary>
    [ComImport, Guid("8102F3A4-6AF1-4233-9764-E7871C9E172D"), CoClass(typeof(CDesignerAnalyzerClass))]
    public interface CDesignerAnalyzer : _CDesignerAnalyzer, __CDesignerAnalyzer_Event
    {
    }

    /// <summary>
    /// The CLSID used at creation, marked creatable by FCanCreate. The ComSourceInterfaces string
    /// names LorleRel.__CDesignerAnalyzer, and a double null closes the list.
    /// </summary>
    [ComImport, Guid("874B3D99-30E4-4EB4-95FA-E42CF81B7966"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("LorleRel.__CDesignerAnalyzer\0\0")]
    public class CDesignerAnalyzerClass : _CDesignerAnalyzer, CDesignerAnalyzer, __CDesignerAnalyzer_Event
    {
        /// <summary>
        /// Extern members with InternalCall and no body, so each call goes to the COM object under
        /// the DispId of the matching interface member. Signatures must match that member exactly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        public virtual extern void Init([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn AddInObject, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKCU, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKLM, [In, MarshalAs(UnmanagedType.Interface)] DAO.Workspace WorkspaceObject, [In, MarshalAs(UnmanagedType.Interface)] DAO.Database dbTeam, [In] bool EmptyGrid);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern void InitForOption([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn AddInObject, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKCU, [In, MarshalAs(UnmanagedType.Interface)] SolvaRen.CAppSettings AppSettingsObject_HKLM, [In, MarshalAs(UnmanagedType.Interface)] DAO.Workspace WorkspaceObject, [In, MarshalAs(UnmanagedType.Interface)] DAO.Database dbTeam);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern void Shutdown();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        public virtual extern void CallDesignerAnalyzerOptions();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern bool GetOption();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        public virtual extern void ShowResults();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030006)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        public virtual extern void ExecuteCommand([In] short CommandID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        public virtual extern void PrepareOperation([In] short CommandID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        public virtual extern void FinishOperation([In] short CommandID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000A)]
        public virtual extern void ProblemFound([In, MarshalAs(UnmanagedType.BStr)] string ProjectName, [In, MarshalAs(UnmanagedType.BStr)] string ProjectItemName, [In, MarshalAs(UnmanagedType.BStr)] string ProjectItemPath, [In, MarshalAs(UnmanagedType.BStr)] string Category, [In, MarshalAs(UnmanagedType.BStr)] string Text, [In, MarshalAs(UnmanagedType.BStr)] string Severity, [In, MarshalAs(UnmanagedType.BStr)] string ControlName);

        /// <summary>
        /// The runtime implements these extern accessors through the ComEventInterface provider of
        /// __CDesignerAnalyzer_Event, so an attached handler lands in
        /// __CDesignerAnalyzer_EventProvider.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CDesignerAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CDesignerAnalyzer_OperationAskedEventHandler OperationAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CDesignerAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler BrowseInCodeDiffSize;
    }

    internal sealed partial class __CDesignerAnalyzer_EventProvider
    {
        /// <summary>
        /// Explicit accessors that pass each delegate to the provider's add_ or remove_ method for
        /// the same event.
        /// </summary>
        event __CDesignerAnalyzer_MenuPopupAskedEventHandler __CDesignerAnalyzer_Event.MenuPopupAsked { add { add_MenuPopupAsked(value); } remove { remove_MenuPopupAsked(value); } }
        event __CDesignerAnalyzer_OperationAskedEventHandler __CDesignerAnalyzer_Event.OperationAsked { add { add_OperationAsked(value); } remove { remove_OperationAsked(value); } }
        event __CDesignerAnalyzer_BrowseInCodeAskedEventHandler __CDesignerAnalyzer_Event.BrowseInCodeAsked { add { add_BrowseInCodeAsked(value); } remove { remove_BrowseInCodeAsked(value); } }
        event __CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler __CDesignerAnalyzer_Event.BrowseInCodeDiffSize { add { add_BrowseInCodeDiffSize(value); } remove { remove_BrowseInCodeDiffSize(value); } }

        /// <summary>
        /// Unadvises every sink still connected and lets the connection point go, as removing the
        /// last handler does; Dispose calls it.
        /// </summary>
        public void Finalize()
        {
            // The lock serializes teardown: the first caller clears the connection point, and a
            // second caller waiting here then returns at the check.
            lock (this)
            {
                // Null means there is nothing left to tear down, including after an earlier
                // Finalize, so a repeated call is a no-op.
                if (m_ConnectionPoint == null)
                    return;
                // m_dwCookie identifies each sink to IConnectionPoint.Unadvise, which stops the
                // object calling it. An empty list skips the loop.
                foreach (__CDesignerAnalyzer_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                // Only the managed field is cleared, with no ReleaseComObject call, so the
                // connection point's wrapper goes when the garbage collector collects it. Clearing
                // still makes the next call return early.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    internal sealed partial class __DocDesignerAnalyzer_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still connected and lets the connection point go, as removing the
        /// last handler does; Dispose calls it.
        /// </summary>
        public void Finalize()
        {
            // Same teardown for the document provider, under its own lock.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Unadvises each __DocDesignerAnalyzer_SinkHelper by its cookie while the
                // connection point is still held.
                foreach (__DocDesignerAnalyzer_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                // Clearing both fields makes a later call return at the null check. The wrapper
                // itself is left to collection.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
