// The interfaces of the CodeSMART 2008 (VS 2005) extended find component that CExtFindClass, its
// event provider and the sink helpers here implement: _CExtFind from the class's members, the
// source interfaces in the shapes of the AldeMex ones (__CExtFind with the IID its provider asks for).
namespace ObteVio
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;
    using GridEX20;

    /// <summary>
    /// The DISPIDs here are the same numbers that CExtFindClass puts on its extern members, so
    /// early-bound calls through this interface and late-bound calls by number reach the same
    /// server slots. CExtFind carries the same GUID, so a cast to either type asks the server for
    /// this interface.
    /// </summary>
    [ComImport, Guid("95BDAC8E-C5EF-4150-BE81-0BBCF28DD1FA"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CExtFind
    {
        /// <summary>
        /// Both arguments travel in and out, so the server may overwrite the command ID or pane
        /// number the caller passed.
        /// </summary>
        [DispId(1610809362)]
        void ExecuteCommand([In, Out] ref int CommandID, [In, Out] ref short PaneNo);
        /// <summary>
        /// The settings, workspace and marker engines are handed over by reference, in the order
        /// HKCU then HKLM and engine one then engine two. EmptyGrid is the only value-type argument
        /// among them.
        /// </summary>
        [DispId(1610809363)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerOne, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerTwo);
        [DispId(1610809364)]
        void ColorResultPaneIsChanged([In, Out, Optional, DefaultParameterValue((short)0)] ref short PaneNo);
        [DispId(1610809365)]
        void ResetHighlightSettings([In, Out] ref bool bMarkersExtFind, [In, Out] ref short iPane);
        [DispId(1610809366)]
        void RestorePositions();
        [DispId(1610809367)]
        void ShowFindDialog([In, Out, Optional, DefaultParameterValue((short)(-1))] ref short PaneNo);
        /// <summary>
        /// SearchLocally shares the -1 default of ShowFindDialog, so omitting the pane means the
        /// same thing to both.
        /// </summary>
        [DispId(1610809368)]
        void SearchLocally([In, Out, Optional, DefaultParameterValue((short)(-1))] ref short PaneNo);
        [DispId(1610809369)]
        void Shutdown();
        [DispId(1610809370)]
        void ShowResults([In, Out] ref short WhichOne);
        /// <summary>
        /// WindowObject is the only member here that returns a COM interface, so the returned
        /// window is marshalled as an interface pointer.
        /// </summary>
        [DispId(1610809371)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Window WindowObject([In, Out] ref short PaneNo);
        [DispId(1610809372)]
        bool IsVisible([In, Out] ref short WhichOne);
        [DispId(1610809373)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref TextDocument tdX);
        /// <summary>
        /// The numbering jumps from 1610809373 to 1610809380. Calls reach members by number, so the
        /// gap must stay as it is and must not be renumbered.
        /// </summary>
        [DispId(1610809380)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref TextDocument tdX);
        [DispId(1610809381)]
        void MarkAllInActiveTextDocument();
    }

    /// <summary>
    /// Because of the CoClass attribute, C# code can write new CExtFind(), and that creates a
    /// CExtFindClass. The interface joins the methods of _CExtFind with the managed events of
    /// __CExtFind_Event.
    /// </summary>
    [ComImport, Guid("95BDAC8E-C5EF-4150-BE81-0BBCF28DD1FA"), CoClass(typeof(CExtFindClass))]
    public interface CExtFind : _CExtFind, __CExtFind_Event { }

    /// <summary>
    /// The server calls these methods on a connected sink by DISPID 1 to 3 through IDispatch alone,
    /// so the numbers, not the names, bind each call.
    /// </summary>
    [ComImport, Guid("D92CB440-94F7-45C1-BA0B-24C8128118D0"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CExtFind
    {
        /// <summary>
        /// Each of the eight arguments is passed by reference. A handler can therefore change the
        /// menu state, for example GroupByBoxVisible, before the server reads it back, and
        /// HitExtraInfo travels as a BSTR both ways.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref short ActivePane, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// Line is the only argument and is passed in and out, so a handler may change it.
        /// </summary>
        [PreserveSig, DispId(2)]
        void SelectInCode([In, Out] ref int Line);
        [PreserveSig, DispId(3)]
        void OperationCompleted();
    }

    /// <summary>
    /// The delegates copy the __CExtFind methods argument for argument, with the same ref and BSTR
    /// marshalling, so event arguments reach managed handlers unchanged.
    /// </summary>
    [ComVisible(false)] public delegate void __CExtFind_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref short ActivePane, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __CExtFind_SelectInCodeEventHandler([In, Out] ref int Line);
    [ComVisible(false)] public delegate void __CExtFind_OperationCompletedEventHandler();

    /// <summary>
    /// This source interface has twelve events with DISPIDs 1 to 12. Its FindMenuPopupAsked has
    /// five arguments, without ActivePane, Docked or CanRefresh, so it is not interchangeable with
    /// the one in __CExtFind.
    /// </summary>
    [ComImport, Guid("98D2CE52-776B-42BF-94E2-8D701A7EB3D5"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocExtFind
    {
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [PreserveSig, DispId(2)]
        void FindNewAsked();
        /// <summary>
        /// The grid control comes through as an IDispatch object passed by reference, not as a
        /// typed GridEX interface.
        /// </summary>
        [PreserveSig, DispId(3)]
        void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        [PreserveSig, DispId(4)]
        void NewFind();
        [PreserveSig, DispId(5)]
        void Refresh();
        [PreserveSig, DispId(6)]
        void CollapseAll();
        [PreserveSig, DispId(7)]
        void ExpandAll();
        /// <summary>
        /// iPane is In/Out, but FindID is In only. A handler's change to FindID is never sent back
        /// to the server.
        /// </summary>
        [PreserveSig, DispId(8)]
        void HistorySearch([In, Out] ref short iPane, [In] short FindID);
        [PreserveSig, DispId(9)]
        void HistoryReplace([In, Out] ref short iPane, [In] short FindID);
        [PreserveSig, DispId(10)]
        void ClearAll();
        [PreserveSig, DispId(11)]
        void FindText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText);
        [PreserveSig, DispId(12)]
        void Highlight([In, Out] ref bool bState);
    }

    /// <summary>
    /// This delegate matches the five-argument FindMenuPopupAsked of __DocExtFind, not the
    /// eight-argument delegate of __CExtFind.
    /// </summary>
    [ComVisible(false)] public delegate void __DocExtFind_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __DocExtFind_FindNewAskedEventHandler();
    [ComVisible(false)] public delegate void __DocExtFind_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
    [ComVisible(false)] public delegate void __DocExtFind_NewFindEventHandler();
    [ComVisible(false)] public delegate void __DocExtFind_RefreshEventHandler();
    [ComVisible(false)] public delegate void __DocExtFind_CollapseAllEventHandler();
    [ComVisible(false)] public delegate void __DocExtFind_ExpandAllEventHandler();
    /// <summary>
    /// FindID is taken by value here, as in the source method, while iPane stays by reference.
    /// </summary>
    [ComVisible(false)] public delegate void __DocExtFind_HistorySearchEventHandler([In, Out] ref short iPane, [In] short FindID);
    [ComVisible(false)] public delegate void __DocExtFind_HistoryReplaceEventHandler([In, Out] ref short iPane, [In] short FindID);
    [ComVisible(false)] public delegate void __DocExtFind_ClearAllEventHandler();
    [ComVisible(false)] public delegate void __DocExtFind_FindTextEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText);
    [ComVisible(false)] public delegate void __DocExtFind_HighlightEventHandler([In, Out] ref bool bState);

    /// <summary>
    /// The managed events of the source interface __CExtFind; the runtime hands each subscription
    /// to __CExtFind_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CExtFind), typeof(__CExtFind_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("54294547-9DD4-4684-9FC3-AAE1175F5210")]
    public interface __CExtFind_Event
    {
        /// <summary>
        /// Each event has the same name as the matching __CExtFind method and uses the delegate
        /// built from it.
        /// </summary>
        event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CExtFind_SelectInCodeEventHandler SelectInCode;
        event __CExtFind_OperationCompletedEventHandler OperationCompleted;
    }

    public partial class CExtFindClass
    {
        /// <summary>
        /// The runtime supplies the add and remove accessors of these extern events. Through the
        /// ComEventInterface on __CExtFind_Event, subscriptions end up in __CExtFind_EventProvider.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_SelectInCodeEventHandler SelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_OperationCompletedEventHandler OperationCompleted;
    }

    internal sealed partial class __CExtFind_EventProvider
    {
        /// <summary>
        /// Each explicit accessor forwards to the provider's add_ or remove_ method of the same
        /// name, so subscription work for every event goes through those methods.
        /// </summary>
        event __CExtFind_FindMenuPopupAskedEventHandler __CExtFind_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CExtFind_SelectInCodeEventHandler __CExtFind_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }
        event __CExtFind_OperationCompletedEventHandler __CExtFind_Event.OperationCompleted { add { add_OperationCompleted(value); } remove { remove_OperationCompleted(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // Locking the provider stops two cleanup calls from unadvising and releasing at once.
            lock (this)
            {
                // The first run sets m_ConnectionPoint to null, so any later call returns here and
                // the cleanup runs once.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper's m_dwCookie names its own advise connection, and unadvising it
                // stops the server from calling that sink.
                foreach (__CExtFind_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The runtime callable wrapper's reference is dropped, and the field is nulled at
                // once so nothing later uses the released object.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // Clearing the helper list drops the last references to the now disconnected
                // sinks.
                m_aEventSinkHelpers = null;
            }
        }
    }
}
