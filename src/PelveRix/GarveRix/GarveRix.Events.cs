// The coclass interfaces and the managed events that these classes and event providers implement.
namespace GarveRix
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because of CoClass, C# lets callers write new CBrowser() and get a CBrowserClass. The object
    /// is then used through this interface, which joins the dispatch members of _CBrowser with the
    /// event of __CBrowser_Event.
    /// </summary>
    [ComImport, Guid("D9C3A71B-6D0E-46F7-88F8-A854AD9580C8"), CoClass(typeof(CBrowserClass))]
    public interface CBrowser : _CBrowser, __CBrowser_Event { }

    /// <summary>
    /// new CCommentsChecker() creates a CCommentsCheckerClass. The Guid here is the interface
    /// identifier the runtime asks that object for when it is cast to this interface.
    /// </summary>
    [ComImport, Guid("1D93F358-99E6-429B-997A-E993EED4D4B7"), CoClass(typeof(CCommentsCheckerClass))]
    public interface CCommentsChecker : _CCommentsChecker, __CCommentsChecker_Event { }

    /// <summary>
    /// This Guid equals the one on _CRevStr, so querying the created CRevStrClass object for
    /// CRevStr asks for the same interface identifier as _CRevStr.
    /// </summary>
    [ComImport, Guid("5341F299-A8D3-44B4-AF5D-ABCE620E5536"), CoClass(typeof(CRevStrClass))]
    public interface CRevStr : _CRevStr, __CRevStr_Event { }

    /// <summary>
    /// DocCrossRefs follows the same pattern, but its event half carries nine events, while each of
    /// the other three coclass interfaces here has one.
    /// </summary>
    [ComImport, Guid("CCD34F28-CCBB-4CB4-B4BB-D30DDF6B3C6E"), CoClass(typeof(DocCrossRefsClass))]
    public interface DocCrossRefs : _DocCrossRefs, __DocCrossRefs_Event { }

    /// <summary>
    /// The managed events of the source interface __CBrowser; the runtime hands each subscription
    /// to __CBrowser_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CBrowser), typeof(__CBrowser_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("7A2C5E19-4B8D-4F36-A0E1-C95D3B6F8A24")]
    public interface __CBrowser_Event
    {
        /// <summary>
        /// A handler attached through this interface is handed by the runtime to
        /// __CBrowser_EventProvider, which passes it on to its add_FindMenuPopupAsked or
        /// remove_FindMenuPopupAsked method.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    public partial class CBrowserClass
    {
        /// <summary>
        /// InternalCall leaves the add and remove bodies to the runtime, so CBrowserClass holds no
        /// delegate field of its own for this event.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    internal sealed partial class __CBrowser_EventProvider
    {
        /// <summary>
        /// This is an explicit implementation, so the event is reachable only through a
        /// __CBrowser_Event reference. Add and remove each pass the delegate unchanged to the
        /// provider's add_ or remove_ method of the same name.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler __CBrowser_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // Locking the provider instance makes the unadvise loop, the release and the clearing
            // of both fields one step with respect to any other code that locks the same object.
            lock (this)
            {
                // The last lines of this method set the field to null, so a repeated call returns
                // here without reading the sink list. For example, if Dispose is called twice, the
                // second call does nothing.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper holds the cookie that its Advise returned, and Unadvise with that
                // cookie detaches that sink. This has to happen before the release below, while
                // the connection point is still usable.
                foreach (__CBrowser_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Drops this wrapper's reference to the COM connection point, which happens only
                // after every sink has been detached.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing the field is what makes the null check above stop any later call.
                m_ConnectionPoint = null;
                // The helper list is dropped together with the connection point, since its cookies
                // are only meaningful for that connection.
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// The managed events of the source interface __CCommentsChecker; the runtime hands each subscription
    /// to __CCommentsChecker_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CCommentsChecker), typeof(__CCommentsChecker_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCommentsChecker_Event
    {
        /// <summary>
        /// This is the only event of __CCommentsChecker_Event, and subscriptions to it go to
        /// __CCommentsChecker_EventProvider.
        /// </summary>
        event __CCommentsChecker_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    public partial class CCommentsCheckerClass
    {
        /// <summary>
        /// The add and remove accessors are supplied by the runtime, so there is no managed body to
        /// change here.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CCommentsChecker_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    internal sealed partial class __CCommentsChecker_EventProvider
    {
        /// <summary>
        /// The explicit form hides the event from code holding the provider type itself. Both
        /// accessors only forward to add_FindMenuPopupAsked or remove_FindMenuPopupAsked.
        /// </summary>
        event __CCommentsChecker_FindMenuPopupAskedEventHandler __CCommentsChecker_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // This uses the same instance lock as the other providers' cleanup, so that teardown
            // cannot interleave with other code that locks this provider.
            lock (this)
            {
                // Returns at once if an earlier run already released the connection point and set
                // it to null.
                if (m_ConnectionPoint == null)
                    return;
                // Calls Unadvise with the cookie of each __CCommentsChecker_SinkHelper still in
                // the list. With an empty list, no Unadvise call is made, but the release below
                // still runs.
                foreach (__CCommentsChecker_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The release happens after the loop because every Unadvise call goes through this
                // same object.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// The managed events of the source interface __CRevStr; the runtime hands each subscription
    /// to __CRevStr_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CRevStr), typeof(__CRevStr_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("86883B1D-2C93-4543-85B9-6D844C0F8228")]
    public interface __CRevStr_Event
    {
        /// <summary>
        /// The only event of __CRevStr_Event, routed to __CRevStr_EventProvider.
        /// </summary>
        event __CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    public partial class CRevStrClass
    {
        /// <summary>
        /// A runtime-supplied event on CRevStrClass with the same name and handler type as the
        /// interface event above.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    internal sealed partial class __CRevStr_EventProvider
    {
        /// <summary>
        /// Forwards the delegate to the provider's own add_ and remove_ methods.
        /// </summary>
        event __CRevStr_FindMenuPopupAskedEventHandler __CRevStr_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // Serialises teardown against other code that locks this instance.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Detaches each remaining sink by its cookie, in list order.
                foreach (__CRevStr_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Releases the connection point only after the loop has finished.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// The managed events of the source interface __DocCrossRefs; the runtime hands each subscription
    /// to __DocCrossRefs_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocCrossRefs), typeof(__DocCrossRefs_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocCrossRefs_Event
    {
        /// <summary>
        /// A handler attached to any of these nine events goes to the __DocCrossRefs_EventProvider
        /// method of the same name, prefixed with add_ or remove_.
        /// </summary>
        event __DocCrossRefs_HistorySearchEventHandler HistorySearch;
        event __DocCrossRefs_ClearAllEventHandler ClearAll;
        event __DocCrossRefs_ExpandAllEventHandler ExpandAll;
        event __DocCrossRefs_CollapseAllEventHandler CollapseAll;
        event __DocCrossRefs_RefreshEventHandler Refresh;
        event __DocCrossRefs_NewFindEventHandler NewFind;
        event __DocCrossRefs_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocCrossRefs_FindNewAskedEventHandler FindNewAsked;
        event __DocCrossRefs_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    public partial class DocCrossRefsClass
    {
        /// <summary>
        /// Each of these nine extern events has the name and handler type of one event in
        /// __DocCrossRefs_Event, and its accessors come from the runtime.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_HistorySearchEventHandler HistorySearch;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_ClearAllEventHandler ClearAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_ExpandAllEventHandler ExpandAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_CollapseAllEventHandler CollapseAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_RefreshEventHandler Refresh;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_NewFindEventHandler NewFind;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_FindSelectInCodeEventHandler FindSelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_FindNewAskedEventHandler FindNewAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
    }

    internal sealed partial class __DocCrossRefs_EventProvider
    {
        /// <summary>
        /// An event added to __DocCrossRefs_Event needs a matching explicit line here, because the
        /// provider implements that interface. Each of the nine lines only forwards the delegate.
        /// </summary>
        event __DocCrossRefs_HistorySearchEventHandler __DocCrossRefs_Event.HistorySearch { add { add_HistorySearch(value); } remove { remove_HistorySearch(value); } }
        event __DocCrossRefs_ClearAllEventHandler __DocCrossRefs_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }
        event __DocCrossRefs_ExpandAllEventHandler __DocCrossRefs_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocCrossRefs_CollapseAllEventHandler __DocCrossRefs_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocCrossRefs_RefreshEventHandler __DocCrossRefs_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocCrossRefs_NewFindEventHandler __DocCrossRefs_Event.NewFind { add { add_NewFind(value); } remove { remove_NewFind(value); } }
        event __DocCrossRefs_FindSelectInCodeEventHandler __DocCrossRefs_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocCrossRefs_FindNewAskedEventHandler __DocCrossRefs_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocCrossRefs_FindMenuPopupAskedEventHandler __DocCrossRefs_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // This is the same cleanup sequence as the other providers: lock, check, unadvise all,
            // release, then clear.
            lock (this)
            {
                // Returns here once the connection point has been nulled by a previous run.
                if (m_ConnectionPoint == null)
                    return;
                // Unadvises with every helper's cookie, so a list of three helpers means three
                // Unadvise calls before the release.
                foreach (__DocCrossRefs_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The release follows the loop, because Unadvise is called on this same connection
                // point.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // Setting this to null along with the connection point leaves the provider in the
                // state that the check above treats as already cleaned up.
                m_aEventSinkHelpers = null;
            }
        }
    }
}
