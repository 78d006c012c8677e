// The event side of these providers: the source interfaces with the IIDs the providers ask the
// connection point for, their delegates, events and sink helpers, in the shapes of the PelveRix ones.
namespace BrisaRa
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using GridEX20;

    /// <summary>
    /// Dispatch-only source interface: the component fires events through IDispatch::Invoke by
    /// DispId, so DispId 1 reaches FindMenuPopupAsked and DispId 2 reaches SelectInCode on whatever
    /// sink implements this interface.
    /// </summary>
    [ComImport, Guid("14B37C6E-3248-4204-84CA-4769E33DFD68"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CBrowser
    {
        /// <summary>
        /// All seven arguments are [In][Out] by reference, so a handler can change, for example,
        /// CanRefresh or HitExtraInfo, and the source reads the new values once the call returns.
        /// iHitTest is a GridEX20 jgexHitTestConstants value.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// Line is input only, so a handler cannot send a value back through it.
        /// </summary>
        [PreserveSig, DispId(2)]
        void SelectInCode([In] int Line);
    }

    /// <summary>
    /// Managed handler type with exactly the parameters of the source method, so the sink helper
    /// can pass its arguments on unchanged. ComVisible(false) keeps the delegate out of COM's view.
    /// </summary>
    [ComVisible(false)] public delegate void __CBrowser_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __CBrowser_SelectInCodeEventHandler([In] int Line);

    /// <summary>
    /// The managed events of the source interface __CBrowser; the runtime hands each subscription
    /// to __CBrowser_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CBrowser), typeof(__CBrowser_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("A7D42F19-5C3E-4B86-8E0D-2F9B61C4E5A8")]
    public interface __CBrowser_Event
    {
        /// <summary>
        /// A += on a CBrowser reference lands on these events and, through the ComEventInterface
        /// attribute, reaches __CBrowser_EventProvider.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// The sink object given to the connection point. It implements __CBrowser so the component can
    /// call it, and turns each call into a call of the stored delegate. ClassInterface None exposes
    /// nothing beyond __CBrowser.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __CBrowser_SinkHelper : __CBrowser
    {
        /// <summary>
        /// Cookie returned when this sink was advised. Finalize passes it to Unadvise to disconnect
        /// this one sink, so it must keep the value the connection point returned.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Stays null until a handler is stored. While null, calls for DispId 1 are ignored, and
        /// the same applies to m_SelectInCodeDelegate for DispId 2.
        /// </summary>
        public __CBrowser_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public __CBrowser_SelectInCodeEventHandler m_SelectInCodeDelegate;

        /// <summary>
        /// Forwards all seven arguments by reference, so values a handler writes travel back to the
        /// COM caller. With no handler, the arguments return exactly as they arrived.
        /// </summary>
        public void FindMenuPopupAsked(ref jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref iHitTest, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        /// <summary>
        /// With no delegate stored, the call returns without doing anything.
        /// </summary>
        public void SelectInCode(int Line)
        {
            if (m_SelectInCodeDelegate != null)
                m_SelectInCodeDelegate(Line);
        }

        /// <summary>
        /// Internal, so only code in this assembly can create a sink.
        /// </summary>
        internal __CBrowser_SinkHelper() { }
    }

    internal sealed partial class __CBrowser_EventProvider
    {
        /// <summary>
        /// Explicit implementations of __CBrowser_Event: += and -= call add_FindMenuPopupAsked and
        /// remove_FindMenuPopupAsked of this class, and the next line does the same for
        /// SelectInCode.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler __CBrowser_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CBrowser_SelectInCodeEventHandler __CBrowser_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // Locks the provider itself, so two cleanups cannot interleave: the second one waits,
            // then finds m_ConnectionPoint null and returns.
            lock (this)
            {
                // A null connection point means cleanup already ran or nothing was ever connected,
                // so a repeated call does nothing.
                if (m_ConnectionPoint == null)
                    return;
                // Unadvises each sink by its own cookie: with two sinks connected, the connection
                // point receives two Unadvise calls.
                foreach (__CBrowser_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Drops the runtime wrapper's reference to the connection point. Done only after
                // every Unadvise, because those calls still use it.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing both fields is what makes the null check above stop any later call.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Same dispatch-only shape as __CBrowser, with the same DispIds 1 and 2 and the same
    /// arguments, under its own IID.
    /// </summary>
    [ComImport, Guid("C88874F7-6F8C-4093-8A6A-381EAB22A655"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CCommentsChecker
    {
        /// <summary>
        /// Seven [In][Out] arguments, as in __CBrowser.FindMenuPopupAsked, so values a handler
        /// changes go back to the source.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [PreserveSig, DispId(2)]
        void SelectInCode([In] int Line);
    }

    [ComVisible(false)] public delegate void __CCommentsChecker_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    /// <summary>
    /// Handler for DispId 2. Its int Line is input only.
    /// </summary>
    [ComVisible(false)] public delegate void __CCommentsChecker_SelectInCodeEventHandler([In] int Line);

    /// <summary>
    /// The managed events of the source interface __CCommentsChecker; the runtime hands each subscription
    /// to __CCommentsChecker_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CCommentsChecker), typeof(__CCommentsChecker_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCommentsChecker_Event
    {
        /// <summary>
        /// Through ComEventInterface, subscriptions to these two events go to
        /// __CCommentsChecker_EventProvider.
        /// </summary>
        event __CCommentsChecker_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CCommentsChecker_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// Sink for __CCommentsChecker. It forwards each dispatched call to the delegate stored for it
    /// and ignores calls that have none.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __CCommentsChecker_SinkHelper : __CCommentsChecker
    {
        /// <summary>
        /// The cookie Finalize hands to Unadvise to disconnect this sink.
        /// </summary>
        public int m_dwCookie;
        public __CCommentsChecker_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public __CCommentsChecker_SelectInCodeEventHandler m_SelectInCodeDelegate;

        /// <summary>
        /// Passes every argument on by reference, so a handler's changes reach the COM caller.
        /// </summary>
        public void FindMenuPopupAsked(ref jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref iHitTest, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        /// <summary>
        /// Does nothing while m_SelectInCodeDelegate is null.
        /// </summary>
        public void SelectInCode(int Line)
        {
            if (m_SelectInCodeDelegate != null)
                m_SelectInCodeDelegate(Line);
        }

        /// <summary>
        /// Internal constructor, so sinks are created only within this assembly.
        /// </summary>
        internal __CCommentsChecker_SinkHelper() { }
    }

    internal sealed partial class __CCommentsChecker_EventProvider
    {
        /// <summary>
        /// += and -= through __CCommentsChecker_Event call this class's add_ and remove_ methods
        /// for each event.
        /// </summary>
        event __CCommentsChecker_FindMenuPopupAskedEventHandler __CCommentsChecker_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CCommentsChecker_SelectInCodeEventHandler __CCommentsChecker_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // The lock on the provider makes concurrent cleanups run one after another.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // One Unadvise per sink, each with its own cookie.
                foreach (__CCommentsChecker_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Releases the connection point only after every sink is disconnected, then clears
                // the fields so a second call returns at the null check.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Source interface of the review strings component, with the same DispIds and arguments as
    /// __CBrowser.
    /// </summary>
    [ComImport, Guid("621DB7E7-19EE-4B18-B77C-B4A7BCF1D334"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CRevStr
    {
        /// <summary>
        /// As in the other two sources, all seven arguments are by reference in and out.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [PreserveSig, DispId(2)]
        void SelectInCode([In] int Line);
    }

    /// <summary>
    /// Matches the source method's parameters exactly, so the sink can forward the arguments as
    /// they are.
    /// </summary>
    [ComVisible(false)] public delegate void __CRevStr_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __CRevStr_SelectInCodeEventHandler([In] int Line);

    /// <summary>
    /// The managed events of the source interface __CRevStr; the runtime hands each subscription
    /// to __CRevStr_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CRevStr), typeof(__CRevStr_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("7D3C7C1D-FCBF-466A-9B95-4CAD5369E105")]
    public interface __CRevStr_Event
    {
        event __CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        /// <summary>
        /// Subscriptions to these events reach __CRevStr_EventProvider through the
        /// ComEventInterface attribute.
        /// </summary>
        event __CRevStr_SelectInCodeEventHandler SelectInCode;
    }

    /// <summary>
    /// Sink for __CRevStr. Each call goes to the delegate stored for it, and calls with no delegate
    /// are ignored.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __CRevStr_SinkHelper : __CRevStr
    {
        /// <summary>
        /// Cookie that Cleanup passes to Unadvise for this sink.
        /// </summary>
        public int m_dwCookie;
        public __CRevStr_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public __CRevStr_SelectInCodeEventHandler m_SelectInCodeDelegate;

        /// <summary>
        /// Forwards the seven by-reference arguments unchanged, so a handler's writes reach the
        /// caller.
        /// </summary>
        public void FindMenuPopupAsked(ref jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref iHitTest, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        public void SelectInCode(int Line)
        {
            if (m_SelectInCodeDelegate != null)
                m_SelectInCodeDelegate(Line);
        }

        /// <summary>
        /// Internal, so only this assembly creates these sinks.
        /// </summary>
        internal __CRevStr_SinkHelper() { }
    }

    internal sealed partial class __CRevStr_EventProvider
    {
        /// <summary>
        /// Explicit event implementations that pass += and -= on to add_ and remove_ methods of
        /// this class.
        /// </summary>
        event __CRevStr_FindMenuPopupAskedEventHandler __CRevStr_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CRevStr_SelectInCodeEventHandler __CRevStr_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// Runs Cleanup on the finalizer thread. An exception left to escape there would end the
        /// process, which is why the catch is empty.
        /// </summary>
        ~__CRevStr_EventProvider()
        {
            // The source may already be gone when the collector runs this.
            try { Cleanup(); } catch (System.Exception) { }
        }

        /// <summary>
        /// The cleanup of the finalizer and of Dispose: unadvises every sink still connected and
        /// releases the connection point.
        /// </summary>
        private void Cleanup()
        {
            // The lock keeps the finalizer and Dispose from cleaning up at the same time:
            // whichever comes second waits, then finds m_ConnectionPoint null.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Each sink is unadvised by its own cookie while the connection point is still
                // held.
                foreach (__CRevStr_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Released last, then both fields are cleared so a repeated Cleanup returns at the
                // null check.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Dispatch source with ten events at DispIds 1 to 10. Its FindMenuPopupAsked has five
    /// arguments, without the Docked and CanRefresh that the other three sources pass.
    /// </summary>
    [ComImport, Guid("D5D18A5B-9C3D-4660-935E-C13A9305A480"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocCrossRefs
    {
        /// <summary>
        /// All five arguments are [In][Out], so the source reads back any values a handler changes.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [PreserveSig, DispId(2)]
        void FindNewAsked();
        /// <summary>
        /// GridExControl arrives as a by-reference IDispatch object, so a handler gets a late-bound
        /// object and can hand back another.
        /// </summary>
        [PreserveSig, DispId(3)]
        void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        /// <summary>
        /// NewFind, Refresh, CollapseAll and ExpandAll each pass one BSTR, sGuid, by reference in
        /// and out.
        /// </summary>
        [PreserveSig, DispId(4)]
        void NewFind([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [PreserveSig, DispId(5)]
        void Refresh([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [PreserveSig, DispId(6)]
        void CollapseAll([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        [PreserveSig, DispId(7)]
        void ExpandAll([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        /// <summary>
        /// FindID is input only. FindNewAsked and ClearAll carry no arguments at all.
        /// </summary>
        [PreserveSig, DispId(8)]
        void HistorySearch([In] int FindID);
        /// <summary>
        /// bState goes in and comes back, so a handler's change reaches the source.
        /// </summary>
        [PreserveSig, DispId(9)]
        void Highlight([In, Out] ref bool bState);
        [PreserveSig, DispId(10)]
        void ClearAll();
    }

    /// <summary>
    /// One delegate per event, each with exactly the parameters of its source method. All are
    /// ComVisible(false).
    /// </summary>
    [ComVisible(false)] public delegate void __DocCrossRefs_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __DocCrossRefs_FindNewAskedEventHandler();
    [ComVisible(false)] public delegate void __DocCrossRefs_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
    [ComVisible(false)] public delegate void __DocCrossRefs_NewFindEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
    [ComVisible(false)] public delegate void __DocCrossRefs_RefreshEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
    [ComVisible(false)] public delegate void __DocCrossRefs_CollapseAllEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
    [ComVisible(false)] public delegate void __DocCrossRefs_ExpandAllEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
    [ComVisible(false)] public delegate void __DocCrossRefs_HistorySearchEventHandler([In] int FindID);
    [ComVisible(false)] public delegate void __DocCrossRefs_HighlightEventHandler([In, Out] ref bool bState);
    [ComVisible(false)] public delegate void __DocCrossRefs_ClearAllEventHandler();

    /// <summary>
    /// The managed events of the source interface __DocCrossRefs; the runtime hands each subscription
    /// to __DocCrossRefs_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocCrossRefs), typeof(__DocCrossRefs_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocCrossRefs_Event
    {
        /// <summary>
        /// Through ComEventInterface, subscribing to any of these ten events goes to
        /// __DocCrossRefs_EventProvider.
        /// </summary>
        event __DocCrossRefs_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocCrossRefs_FindNewAskedEventHandler FindNewAsked;
        event __DocCrossRefs_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocCrossRefs_NewFindEventHandler NewFind;
        event __DocCrossRefs_RefreshEventHandler Refresh;
        event __DocCrossRefs_CollapseAllEventHandler CollapseAll;
        event __DocCrossRefs_ExpandAllEventHandler ExpandAll;
        event __DocCrossRefs_HistorySearchEventHandler HistorySearch;
        event __DocCrossRefs_HighlightEventHandler Highlight;
        event __DocCrossRefs_ClearAllEventHandler ClearAll;
    }

    /// <summary>
    /// Sink for __DocCrossRefs: it holds one delegate per event, and each method calls its delegate
    /// only when one is stored.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __DocCrossRefs_SinkHelper : __DocCrossRefs
    {
        /// <summary>
        /// Cookie the provider's Cleanup passes to Unadvise to disconnect this sink.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Each of the ten delegate fields stays null until a handler is stored, and a null field
        /// makes its event do nothing.
        /// </summary>
        public __DocCrossRefs_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;
        public __DocCrossRefs_FindNewAskedEventHandler m_FindNewAskedDelegate;
        public __DocCrossRefs_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;
        public __DocCrossRefs_NewFindEventHandler m_NewFindDelegate;
        public __DocCrossRefs_RefreshEventHandler m_RefreshDelegate;
        public __DocCrossRefs_CollapseAllEventHandler m_CollapseAllDelegate;
        public __DocCrossRefs_ExpandAllEventHandler m_ExpandAllDelegate;
        public __DocCrossRefs_HistorySearchEventHandler m_HistorySearchDelegate;
        public __DocCrossRefs_HighlightEventHandler m_HighlightDelegate;
        public __DocCrossRefs_ClearAllEventHandler m_ClearAllDelegate;

        /// <summary>
        /// Forwards the five by-reference arguments unchanged, so the source sees a handler's
        /// writes.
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

        /// <summary>
        /// GridExControl is passed by reference, so a handler that replaces the object hands the
        /// new one back to the source.
        /// </summary>
        public void FindSelectInCode(ref object GridExControl)
        {
            if (m_FindSelectInCodeDelegate != null)
                m_FindSelectInCodeDelegate(ref GridExControl);
        }

        /// <summary>
        /// sGuid is passed on by reference, as it also is in Refresh, CollapseAll and ExpandAll
        /// below.
        /// </summary>
        public void NewFind(ref string sGuid)
        {
            if (m_NewFindDelegate != null)
                m_NewFindDelegate(ref sGuid);
        }

        public void Refresh(ref string sGuid)
        {
            if (m_RefreshDelegate != null)
                m_RefreshDelegate(ref sGuid);
        }

        public void CollapseAll(ref string sGuid)
        {
            if (m_CollapseAllDelegate != null)
                m_CollapseAllDelegate(ref sGuid);
        }

        public void ExpandAll(ref string sGuid)
        {
            if (m_ExpandAllDelegate != null)
                m_ExpandAllDelegate(ref sGuid);
        }

        /// <summary>
        /// FindID is passed by value, so nothing comes back to the source through it.
        /// </summary>
        public void HistorySearch(int FindID)
        {
            if (m_HistorySearchDelegate != null)
                m_HistorySearchDelegate(FindID);
        }

        /// <summary>
        /// A handler's change to bState goes back to the source.
        /// </summary>
        public void Highlight(ref bool bState)
        {
            if (m_HighlightDelegate != null)
                m_HighlightDelegate(ref bState);
        }

        /// <summary>
        /// With no delegate stored, ClearAll returns without effect.
        /// </summary>
        public void ClearAll()
        {
            if (m_ClearAllDelegate != null)
                m_ClearAllDelegate();
        }

        /// <summary>
        /// Internal, so sinks come only from code in this assembly.
        /// </summary>
        internal __DocCrossRefs_SinkHelper() { }
    }

    internal sealed partial class __DocCrossRefs_EventProvider
    {
        /// <summary>
        /// Ten explicit event implementations: += and -= on __DocCrossRefs_Event call the matching
        /// add_ or remove_ method of this class.
        /// </summary>
        event __DocCrossRefs_FindMenuPopupAskedEventHandler __DocCrossRefs_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocCrossRefs_FindNewAskedEventHandler __DocCrossRefs_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocCrossRefs_FindSelectInCodeEventHandler __DocCrossRefs_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocCrossRefs_NewFindEventHandler __DocCrossRefs_Event.NewFind { add { add_NewFind(value); } remove { remove_NewFind(value); } }
        event __DocCrossRefs_RefreshEventHandler __DocCrossRefs_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocCrossRefs_CollapseAllEventHandler __DocCrossRefs_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocCrossRefs_ExpandAllEventHandler __DocCrossRefs_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocCrossRefs_HistorySearchEventHandler __DocCrossRefs_Event.HistorySearch { add { add_HistorySearch(value); } remove { remove_HistorySearch(value); } }
        event __DocCrossRefs_HighlightEventHandler __DocCrossRefs_Event.Highlight { add { add_Highlight(value); } remove { remove_Highlight(value); } }
        event __DocCrossRefs_ClearAllEventHandler __DocCrossRefs_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }

        /// <summary>
        /// Runs Cleanup on the finalizer thread and swallows any exception, since one escaping a
        /// finalizer would end the process.
        /// </summary>
        ~__DocCrossRefs_EventProvider()
        {
            // The source may already be gone when the collector runs this.
            try { Cleanup(); } catch (System.Exception) { }
        }

        /// <summary>
        /// The cleanup of the finalizer and of Dispose: unadvises every sink still connected and
        /// releases the connection point.
        /// </summary>
        private void Cleanup()
        {
            // Locks the provider so the finalizer and Dispose cannot clean up at the same time.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Disconnects each sink with its own cookie before the connection point is
                // released.
                foreach (__DocCrossRefs_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Releases the wrapper's reference, then clears both fields so any later call
                // stops at the null check.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
