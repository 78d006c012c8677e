// The coclass interfaces and the managed events that these classes and event providers implement.
namespace PelveRix
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The CoClass attribute lets code write new CBrowser() and get a CBrowserClass. That class's
    /// ComSourceInterfaces names __CBrowser, the same source interface that __CBrowser_Event maps
    /// below.
    /// </summary>
    [ComImport, Guid("32C0CDAF-CA80-4B07-809B-C68F66145491"), CoClass(typeof(CBrowserClass))]
    public interface CBrowser : _CBrowser, __CBrowser_Event { }

    /// <summary>
    /// new CCommentsChecker() creates a CCommentsCheckerClass. This interface joins its dispatch
    /// members with the two events of __CCommentsChecker_Event.
    /// </summary>
    [ComImport, Guid("3DB1565D-7F5D-4032-8842-7C163CF4667F"), CoClass(typeof(CCommentsCheckerClass))]
    public interface CCommentsChecker : _CCommentsChecker, __CCommentsChecker_Event { }

    /// <summary>
    /// CRevStr has the same shape: construction goes to CRevStrClass, and its events are those of
    /// __CRevStr_Event.
    /// </summary>
    [ComImport, Guid("4D580A9A-D278-4728-9178-117203757728"), CoClass(typeof(CRevStrClass))]
    public interface CRevStr : _CRevStr, __CRevStr_Event { }

    /// <summary>
    /// DocCrossRefs has the largest event set in this namespace, with ten events through
    /// __DocCrossRefs_Event.
    /// </summary>
    [ComImport, Guid("90752909-AB11-423F-9497-7877EBE95079"), CoClass(typeof(DocCrossRefsClass))]
    public interface DocCrossRefs : _DocCrossRefs, __DocCrossRefs_Event { }

    /// <summary>
    /// Parser has no event half, so new Parser() yields a ParserClass that offers only the _Parser
    /// members, and there are no events to subscribe to through this interface.
    /// </summary>
    [ComImport, Guid("0769D073-3122-4E0B-8F26-7F5EF30BA8EA"), CoClass(typeof(ParserClass))]
    public interface Parser : _Parser { }

    /// <summary>
    /// The managed events of the source interface __CBrowser; the runtime hands each subscription
    /// to __CBrowser_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CBrowser), typeof(__CBrowser_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("215A6DF7-4599-49EC-997D-B645A603C9FB")]
    public interface __CBrowser_Event
    {
        /// <summary>
        /// Subscribing to either event through this interface makes the runtime pass the handler to
        /// __CBrowser_EventProvider, not to the COM object.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        /// <summary>
        /// SelectInCode takes the same route as FindMenuPopupAsked, through the provider's
        /// add_SelectInCode and remove_SelectInCode.
        /// </summary>
        event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    public partial class CBrowserClass
    {
        /// <summary>
        /// CBrowserClass lists __CBrowser_Event among its interfaces, and these two extern events
        /// are what satisfy it. Their add and remove come from the runtime.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    internal sealed partial class __CBrowser_EventProvider
    {
        /// <summary>
        /// These are explicit implementations, reachable only through a __CBrowser_Event reference.
        /// Each passes the delegate unchanged to the provider's matching method.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler __CBrowser_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CBrowser_SelectInCodeEventHandler __CBrowser_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // Taking the instance lock keeps the sink list and the connection point from being
            // seen half torn down by other code that locks this provider.
            lock (this)
            {
                // After one full run the field is null, so any later call ends here and the sink
                // list is not read.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper's cookie goes back to Unadvise, which detaches that sink from the
                // COM source. This runs before the release because it uses the connection point.
                foreach (__CBrowser_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Drops this wrapper's reference to the connection point once no sinks are still
                // advised on it.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                // Nulling the connection point is what turns the check at the top into an early
                // return on any later call.
                m_ConnectionPoint = null;
                // The cookies in this list belong to the released connection, so the list is
                // cleared along with it.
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
        /// Handlers for this event reach __CCommentsChecker_EventProvider by way of the
        /// ComEventInterface mapping.
        /// </summary>
        event __CCommentsChecker_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        /// <summary>
        /// SelectInCode is routed the same way, to add_SelectInCode and remove_SelectInCode on the
        /// provider.
        /// </summary>
        event __CCommentsChecker_SelectInCodeEventHandler SelectInCode;
    }

    public partial class CCommentsCheckerClass
    {
        /// <summary>
        /// Runtime-supplied accessors, so CCommentsCheckerClass keeps no managed delegate list for
        /// these two events.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CCommentsChecker_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CCommentsChecker_SelectInCodeEventHandler SelectInCode;
    }

    internal sealed partial class __CCommentsChecker_EventProvider
    {
        /// <summary>
        /// Both explicit accessors here only forward, so any subscription bookkeeping happens in
        /// the provider's add_ and remove_ methods.
        /// </summary>
        event __CCommentsChecker_FindMenuPopupAskedEventHandler __CCommentsChecker_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CCommentsChecker_SelectInCodeEventHandler __CCommentsChecker_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // This is the same teardown as the CBrowser provider, and it runs under this
            // instance's lock.
            lock (this)
            {
                // Returns early when an earlier run already cleared the connection point.
                if (m_ConnectionPoint == null)
                    return;
                // Unadvises every __CCommentsChecker_SinkHelper still listed, using its cookie.
                foreach (__CCommentsChecker_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The release comes only after all of the Unadvise calls on this object have been
                // made.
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
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("4FACB3FB-483D-4CCC-8B5A-CFF3D48E51F2")]
    public interface __CRevStr_Event
    {
        /// <summary>
        /// Like the other source interfaces in this namespace, __CRevStr_Event has two events, and
        /// both are handled by __CRevStr_EventProvider.
        /// </summary>
        event __CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CRevStr_SelectInCodeEventHandler SelectInCode;
    }

    public partial class CRevStrClass
    {
        /// <summary>
        /// Each extern event here matches one in __CRevStr_Event by name and handler type.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CRevStr_SelectInCodeEventHandler SelectInCode;
    }

    internal sealed partial class __CRevStr_EventProvider
    {
        /// <summary>
        /// Forwards add and remove for FindMenuPopupAsked to the provider.
        /// </summary>
        event __CRevStr_FindMenuPopupAskedEventHandler __CRevStr_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        /// <summary>
        /// Forwards add and remove for SelectInCode to the provider.
        /// </summary>
        event __CRevStr_SelectInCodeEventHandler __CRevStr_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // Locks the provider so that cleanup is one step with respect to other code that locks
            // it.
            lock (this)
            {
                // A null connection point means the cleanup has already run, so the method
                // returns.
                if (m_ConnectionPoint == null)
                    return;
                // Detaches each remaining sink by the cookie its helper holds.
                foreach (__CRevStr_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Releases the connection point after the last Unadvise call.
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
        /// Ten events: a handler added to any of them is handed by the runtime to
        /// __DocCrossRefs_EventProvider and its add_ method of the same name.
        /// </summary>
        event __DocCrossRefs_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocCrossRefs_FindNewAskedEventHandler FindNewAsked;
        event __DocCrossRefs_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocCrossRefs_NewFindEventHandler NewFind;
        event __DocCrossRefs_RefreshEventHandler Refresh;
        event __DocCrossRefs_CollapseAllEventHandler CollapseAll;
        event __DocCrossRefs_ExpandAllEventHandler ExpandAll;
        event __DocCrossRefs_HistorySearchEventHandler HistorySearch;
        /// <summary>
        /// Highlight, like the other nine events, has a matching extern event in DocCrossRefsClass
        /// and a forwarding line in the provider below.
        /// </summary>
        event __DocCrossRefs_HighlightEventHandler Highlight;
        event __DocCrossRefs_ClearAllEventHandler ClearAll;
    }

    public partial class DocCrossRefsClass
    {
        /// <summary>
        /// These ten extern events match __DocCrossRefs_Event one for one by name and handler type,
        /// and their accessors come from the runtime.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_FindNewAskedEventHandler FindNewAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_FindSelectInCodeEventHandler FindSelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_NewFindEventHandler NewFind;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_RefreshEventHandler Refresh;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_CollapseAllEventHandler CollapseAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_ExpandAllEventHandler ExpandAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_HistorySearchEventHandler HistorySearch;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_HighlightEventHandler Highlight;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocCrossRefs_ClearAllEventHandler ClearAll;
    }

    internal sealed partial class __DocCrossRefs_EventProvider
    {
        /// <summary>
        /// The provider implements __DocCrossRefs_Event, so every event in it needs one of these
        /// explicit lines. All ten only forward to add_ and remove_ methods.
        /// </summary>
        event __DocCrossRefs_FindMenuPopupAskedEventHandler __DocCrossRefs_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocCrossRefs_FindNewAskedEventHandler __DocCrossRefs_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocCrossRefs_FindSelectInCodeEventHandler __DocCrossRefs_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocCrossRefs_NewFindEventHandler __DocCrossRefs_Event.NewFind { add { add_NewFind(value); } remove { remove_NewFind(value); } }
        event __DocCrossRefs_RefreshEventHandler __DocCrossRefs_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocCrossRefs_CollapseAllEventHandler __DocCrossRefs_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocCrossRefs_ExpandAllEventHandler __DocCrossRefs_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocCrossRefs_HistorySearchEventHandler __DocCrossRefs_Event.HistorySearch { add { add_HistorySearch(value); } remove { remove_HistorySearch(value); } }
        /// <summary>
        /// Highlight's accessors forward like the others, to add_Highlight and remove_Highlight.
        /// </summary>
        event __DocCrossRefs_HighlightEventHandler __DocCrossRefs_Event.Highlight { add { add_Highlight(value); } remove { remove_Highlight(value); } }
        event __DocCrossRefs_ClearAllEventHandler __DocCrossRefs_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // This is the same cleanup pattern again, done under the instance lock.
            lock (this)
            {
                // Once a previous run has nulled the connection point, any later call ends here.
                if (m_ConnectionPoint == null)
                    return;
                // Calls Unadvise once for each helper in the list, each time with that helper's
                // cookie.
                foreach (__DocCrossRefs_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The connection point is released only after every sink has been detached from
                // it.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // Cleared together with the connection point, since these cookies refer to that
                // released connection.
                m_aEventSinkHelpers = null;
            }
        }
    }
}
