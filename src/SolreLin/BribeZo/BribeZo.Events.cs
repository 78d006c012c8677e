// The CodeSMART 2008 (VS 2005) XML analyzer: the interfaces its event providers in this folder
// connect to, with the IIDs they ask for, and the members that the XML analyzer window calls.
namespace BribeZo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using GridEX20;

    /// <summary>
    /// Dual default interface of the analyzer. FDual lets callers bind early through the vtable, in
    /// the order the members are declared here, or late through IDispatch by DispId. Inserting or
    /// reordering members therefore moves every later vtable slot, while late-bound calls keep
    /// working through the DispIds.
    /// </summary>
    [ComImport, Guid("D3D20D4D-3217-4144-9DD6-B5751A239097"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CXmlAnalyzer
    {
        /// <summary>
        /// Every object argument is marshalled as a COM interface pointer and passed by reference,
        /// so callers must supply assignable variables. EmptyGrid is in/out, so the callee can
        /// write a new value back into the caller's bool.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database TeamDB, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database PersonalDB, [In, Out] ref bool EmptyGrid);
        [DispId(1610809345)]
        void Shutdown();
        /// <summary>
        /// DispIds jump from 1610809345 to 1610809350 here. They are the identifiers the server
        /// answers to, so they are kept as they stand and must not be renumbered to close the gap.
        /// </summary>
        [DispId(1610809350)]
        void ExecuteCommand([In, Out] ref int CommandID);
        [DispId(1610809352)]
        void ShowResults();
        /// <summary>
        /// The window comes back as an interface pointer, so the caller receives a runtime callable
        /// wrapper around it rather than a managed object.
        /// </summary>
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809354)]
        void Find();
    }

    /// <summary>
    /// Shares the IID of _CXmlAnalyzer, so a cast to this interface asks the object for its default
    /// interface. The CoClass attribute makes new CXmlAnalyzer() compile into the creation of
    /// CXmlAnalyzerClass. The joined event interface lets handlers be attached straight on the
    /// result.
    /// </summary>
    [ComImport, Guid("D3D20D4D-3217-4144-9DD6-B5751A239097"), CoClass(typeof(CXmlAnalyzerClass))]
    public interface CXmlAnalyzer : _CXmlAnalyzer, __CXmlAnalyzer_Event { }

    /// <summary>
    /// The Guid is the CLSID used to create the object, and ClassInterface None stops the runtime
    /// from generating a class interface. ComSourceInterfaces names __CXmlAnalyzer as the interface
    /// whose calls become the events declared below.
    /// </summary>
    [ComImport, Guid("D8A1F769-DD5F-405E-9274-DFA654AD4F46"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("BribeZo.__CXmlAnalyzer\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CXmlAnalyzerClass : _CXmlAnalyzer, CXmlAnalyzer, __CXmlAnalyzer_Event
    {
        /// <summary>
        /// None of these methods has a managed body. InternalCall hands each call to the runtime,
        /// which forwards it to the COM object, so the DispIds and signatures have to agree with
        /// those in _CXmlAnalyzer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database TeamDB, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database PersonalDB, [In, Out] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        public virtual extern void Find();
        /// <summary>
        /// The runtime supplies the add and remove accessors of these extern events. Their delegate
        /// types must be the ones __CXmlAnalyzer_Event declares, because the class implements that
        /// interface.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CXmlAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CXmlAnalyzer_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// A pure dispinterface: the server raises events by IDispatch Invoke with DispId 1 or 2. The
    /// DispIds, not the member order, choose which sink method runs, so changing a DispId breaks
    /// the match.
    /// </summary>
    [ComImport, Guid("0A503BAF-FDC5-4E0D-8FC0-D1708CFD19C4"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CXmlAnalyzer
    {
        /// <summary>
        /// All seven arguments are in/out. Whatever a handler assigns to them, for example a new
        /// HitExtraInfo string, travels back to the server when the call returns.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In] [Out] ref jgexHitTestConstants iHitTest, [In] [Out] ref bool Docked, [In] [Out] ref bool GroupByBoxVisible, [In] [Out] ref int RowCount, [In] [Out] ref bool IsRowSelected, [In] [Out] ref bool CanRefresh, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// Line is passed by value only, so a handler has no way to send a value back through this
        /// event.
        /// </summary>
        [PreserveSig, DispId(2)]
        void SelectInCode([In] int Line);
    }

    /// <summary>
    /// These delegates copy the source methods' parameter lists, so the sink can forward every
    /// argument unchanged, ref included. ComVisible false keeps them out of anything exported to
    /// COM.
    /// </summary>
    [ComVisible(false)] public delegate void __CXmlAnalyzer_FindMenuPopupAskedEventHandler([In] [Out] ref jgexHitTestConstants iHitTest, [In] [Out] ref bool Docked, [In] [Out] ref bool GroupByBoxVisible, [In] [Out] ref int RowCount, [In] [Out] ref bool IsRowSelected, [In] [Out] ref bool CanRefresh, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __CXmlAnalyzer_SelectInCodeEventHandler([In] int Line);

    /// <summary>
    /// The managed events of the source interface __CXmlAnalyzer; the runtime hands each subscription
    /// to __CXmlAnalyzer_EventProvider. Mono subscribes through the component's own implementation of
    /// this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CXmlAnalyzer), typeof(__CXmlAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("5C0A9E47-2B13-4F6D-8E21-A7D4C3B9F086")]
    public interface __CXmlAnalyzer_Event
    {
        event __CXmlAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CXmlAnalyzer_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// This object is handed to the server as the event sink. It implements __CXmlAnalyzer so that
    /// Invoke calls reach the methods below, and ClassInterface None exposes nothing else to COM.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __CXmlAnalyzer_SinkHelper : __CXmlAnalyzer
    {
        /// <summary>
        /// Cookie of this sink's connection. Finalize passes it to Unadvise to disconnect exactly
        /// this sink, so it must not be changed while the sink is connected.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Handler slots. A slot left null means that event is dropped, as the checks in the
        /// methods below show.
        /// </summary>
        public __CXmlAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public __CXmlAnalyzer_SelectInCodeEventHandler m_SelectInCodeDelegate;

        public void FindMenuPopupAsked(ref jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            // With no handler, the call returns at once and the seven in/out arguments go back to
            // the server unchanged.
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref iHitTest, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        public void SelectInCode(int Line)
        {
            if (m_SelectInCodeDelegate != null)
                m_SelectInCodeDelegate(Line);
        }

        /// <summary>
        /// Internal constructor, so sinks can only be created by code inside this assembly.
        /// </summary>
        internal __CXmlAnalyzer_SinkHelper() { }
    }

    internal sealed partial class __CXmlAnalyzer_EventProvider
    {
        /// <summary>
        /// These explicit implementations route each add and remove to the provider's own add_ and
        /// remove_ methods. Subscribing through the interface and calling those methods directly
        /// therefore take the same path.
        /// </summary>
        event __CXmlAnalyzer_FindMenuPopupAskedEventHandler __CXmlAnalyzer_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CXmlAnalyzer_SelectInCodeEventHandler __CXmlAnalyzer_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // Locks on the provider instance, so this clean-up cannot interleave with other code
            // that locks on the same object.
            lock (this)
            {
                // After a first run the connection point is null, so any later call returns at
                // once without touching the sinks again.
                if (m_ConnectionPoint == null)
                    return;
                // Each sink is disconnected by its cookie before the connection point is released,
                // because Unadvise is called through that connection point.
                foreach (__CXmlAnalyzer_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Decrements the wrapper's reference count now, rather than leaving the release of
                // the connection point to the garbage collector.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing this field is what makes the null check above end every later call.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Second source interface, also a pure dispinterface, so its eight methods are matched to
    /// incoming Invoke calls by DispIds 1 to 8.
    /// </summary>
    [ComImport, Guid("DD8EC907-4EB5-41B3-9180-F8D4EF3F8A81"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocXMLAnalyzer
    {
        /// <summary>
        /// Takes five in/out arguments, lacking the Docked and CanRefresh of __CXmlAnalyzer's
        /// method of the same name. The two FindMenuPopupAsked delegates therefore cannot be
        /// swapped.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In] [Out] ref jgexHitTestConstants iHitTest, [In] [Out] ref bool GroupByBoxVisible, [In] [Out] ref int RowCount, [In] [Out] ref bool IsRowSelected, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [PreserveSig, DispId(2)]
        void FindNewAsked();
        /// <summary>
        /// The grid control is passed as an IDispatch by reference. A handler sees it as object and
        /// may assign a different object back.
        /// </summary>
        [PreserveSig, DispId(3)]
        void FindSelectInCode([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        [PreserveSig, DispId(4)]
        void NewXmlAnalysis();
        [PreserveSig, DispId(5)]
        void Refresh();
        [PreserveSig, DispId(6)]
        void CollapseAll();
        [PreserveSig, DispId(7)]
        void ExpandAll();
        [PreserveSig, DispId(8)]
        void ClearAll();
    }

    /// <summary>
    /// Same rule as the delegates above: each parameter list copies the matching __DocXMLAnalyzer
    /// method, so its sink can forward arguments unchanged.
    /// </summary>
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_FindMenuPopupAskedEventHandler([In] [Out] ref jgexHitTestConstants iHitTest, [In] [Out] ref bool GroupByBoxVisible, [In] [Out] ref int RowCount, [In] [Out] ref bool IsRowSelected, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_FindNewAskedEventHandler();
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_FindSelectInCodeEventHandler([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_NewXmlAnalysisEventHandler();
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_RefreshEventHandler();
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_CollapseAllEventHandler();
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_ExpandAllEventHandler();
    [ComVisible(false)] public delegate void __DocXMLAnalyzer_ClearAllEventHandler();

    /// <summary>
    /// The managed events of the source interface __DocXMLAnalyzer; the runtime hands each subscription
    /// to __DocXMLAnalyzer_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocXMLAnalyzer), typeof(__DocXMLAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocXMLAnalyzer_Event
    {
        event __DocXMLAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocXMLAnalyzer_FindNewAskedEventHandler FindNewAsked;
        event __DocXMLAnalyzer_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocXMLAnalyzer_NewXmlAnalysisEventHandler NewXmlAnalysis;
        event __DocXMLAnalyzer_RefreshEventHandler Refresh;
        event __DocXMLAnalyzer_CollapseAllEventHandler CollapseAll;
        event __DocXMLAnalyzer_ExpandAllEventHandler ExpandAll;
        event __DocXMLAnalyzer_ClearAllEventHandler ClearAll;
    }

    /// <summary>
    /// Sink for __DocXMLAnalyzer. It works like __CXmlAnalyzer_SinkHelper, with one cookie and one
    /// delegate slot for each of the eight events.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __DocXMLAnalyzer_SinkHelper : __DocXMLAnalyzer
    {
        public int m_dwCookie;
        public __DocXMLAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public __DocXMLAnalyzer_FindNewAskedEventHandler m_FindNewAskedDelegate;
        public __DocXMLAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        public __DocXMLAnalyzer_NewXmlAnalysisEventHandler m_NewXmlAnalysisDelegate;
        public __DocXMLAnalyzer_RefreshEventHandler m_RefreshDelegate;
        public __DocXMLAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate;
        public __DocXMLAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate;
        public __DocXMLAnalyzer_ClearAllEventHandler m_ClearAllDelegate;

        /// <summary>
        /// A null slot is skipped. Otherwise the five ref arguments pass straight through, so a
        /// handler's changes reach the server.
        /// </summary>
        public void FindMenuPopupAsked(ref jgexHitTestConstants iHitTest, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref string HitExtraInfo)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref iHitTest, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref HitExtraInfo);
        }

        public void FindNewAsked()
        {
            if (m_FindNewAskedDelegate != null)
                m_FindNewAskedDelegate();
        }

        public void FindSelectInCode(ref object GridExControl)
        {
            if (m_FindSelectInCodeDelegate != null)
                m_FindSelectInCodeDelegate(ref GridExControl);
        }

        public void NewXmlAnalysis()
        {
            if (m_NewXmlAnalysisDelegate != null)
                m_NewXmlAnalysisDelegate();
        }

        public void Refresh()
        {
            if (m_RefreshDelegate != null)
                m_RefreshDelegate();
        }

        public void CollapseAll()
        {
            if (m_CollapseAllDelegate != null)
                m_CollapseAllDelegate();
        }

        public void ExpandAll()
        {
            if (m_ExpandAllDelegate != null)
                m_ExpandAllDelegate();
        }

        public void ClearAll()
        {
            if (m_ClearAllDelegate != null)
                m_ClearAllDelegate();
        }

        internal __DocXMLAnalyzer_SinkHelper() { }
    }

    internal sealed partial class __DocXMLAnalyzer_EventProvider
    {
        /// <summary>
        /// Each explicit event forwards to the matching add_ or remove_ method of this provider,
        /// one pair for each of the eight events.
        /// </summary>
        event __DocXMLAnalyzer_FindMenuPopupAskedEventHandler __DocXMLAnalyzer_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocXMLAnalyzer_FindNewAskedEventHandler __DocXMLAnalyzer_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocXMLAnalyzer_FindSelectInCodeEventHandler __DocXMLAnalyzer_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocXMLAnalyzer_NewXmlAnalysisEventHandler __DocXMLAnalyzer_Event.NewXmlAnalysis { add { add_NewXmlAnalysis(value); } remove { remove_NewXmlAnalysis(value); } }
        event __DocXMLAnalyzer_RefreshEventHandler __DocXMLAnalyzer_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocXMLAnalyzer_CollapseAllEventHandler __DocXMLAnalyzer_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocXMLAnalyzer_ExpandAllEventHandler __DocXMLAnalyzer_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocXMLAnalyzer_ClearAllEventHandler __DocXMLAnalyzer_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // Uses the same steps as the __CXmlAnalyzer provider, in the same order: lock, return
            // if already released, unadvise every sink by cookie, release the connection point,
            // then clear both fields.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (__DocXMLAnalyzer_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
