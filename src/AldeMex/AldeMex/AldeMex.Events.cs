// The coclass interfaces and the managed events that these classes and event providers implement.
namespace AldeMex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because of the CoClass attribute on this ComImport interface, `new CExtFind()` creates a
    /// CExtFindClass, and the caller gets the methods of _CExtFind and the events of
    /// __CExtFind_Event through one type.
    /// </summary>
    [ComImport, Guid("1F4A3EEC-09F2-4FF6-B111-B6E9F8C83595"), CoClass(typeof(CExtFindClass))]
    public interface CExtFind : _CExtFind, __CExtFind_Event { }

    /// <summary>
    /// Because of its CoClass attribute, `new DocExtFind()` likewise creates a DocExtFindClass,
    /// combining _DocExtFind with the twelve events of __DocExtFind_Event.
    /// </summary>
    [ComImport, Guid("2A15544B-AAFF-48E5-B520-DE4C54A8FC94"), CoClass(typeof(DocExtFindClass))]
    public interface DocExtFind : _DocExtFind, __DocExtFind_Event { }

    /// <summary>
    /// The managed events of the source interface __DocExtFind; the runtime hands each subscription
    /// to __DocExtFind_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocExtFind), typeof(__DocExtFind_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocExtFind_Event
    {
        /// <summary>
        /// Each of these twelve events has a twin in DocExtFindClass and in
        /// __DocExtFind_EventProvider with the same name and handler type. Adding an event here
        /// means adding it in both places as well.
        /// </summary>
        event __DocExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocExtFind_FindNewAskedEventHandler FindNewAsked;
        event __DocExtFind_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocExtFind_NewFindEventHandler NewFind;
        event __DocExtFind_RefreshEventHandler Refresh;
        event __DocExtFind_CollapseAllEventHandler CollapseAll;
        event __DocExtFind_ExpandAllEventHandler ExpandAll;
        event __DocExtFind_HistorySearchEventHandler HistorySearch;
        event __DocExtFind_HistoryReplaceEventHandler HistoryReplace;
        event __DocExtFind_ClearAllEventHandler ClearAll;
        event __DocExtFind_FindTextEventHandler FindText;
        event __DocExtFind_HighlightEventHandler Highlight;
    }

    public partial class CExtFindClass
    {
        /// <summary>
        /// These three events have no managed add or remove body; the runtime supplies them, so
        /// their names and handler types must match __CExtFind_Event.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_SelectInCodeEventHandler SelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __CExtFind_OperationCompletedEventHandler OperationCompleted;
    }

    public partial class DocExtFindClass
    {
        /// <summary>
        /// These mirror, one for one and in the same order, the twelve events declared on
        /// __DocExtFind_Event.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindNewAskedEventHandler FindNewAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindSelectInCodeEventHandler FindSelectInCode;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_NewFindEventHandler NewFind;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_RefreshEventHandler Refresh;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_CollapseAllEventHandler CollapseAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_ExpandAllEventHandler ExpandAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_HistorySearchEventHandler HistorySearch;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_HistoryReplaceEventHandler HistoryReplace;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_ClearAllEventHandler ClearAll;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_FindTextEventHandler FindText;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __DocExtFind_HighlightEventHandler Highlight;
    }

    internal sealed partial class __CExtFind_EventProvider
    {
        /// <summary>
        /// Each explicit event passes a subscription to the provider's add_ method of the same
        /// name, and an unsubscription to its remove_ method.
        /// </summary>
        event __CExtFind_FindMenuPopupAskedEventHandler __CExtFind_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __CExtFind_SelectInCodeEventHandler __CExtFind_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }
        event __CExtFind_OperationCompletedEventHandler __CExtFind_Event.OperationCompleted { add { add_OperationCompleted(value); } remove { remove_OperationCompleted(value); } }
    }

    internal sealed partial class __DocExtFind_EventProvider
    {
        /// <summary>
        /// The twelve explicit events below forward to add_ and remove_ methods named after each
        /// event, as the three of __CExtFind_EventProvider do.
        /// </summary>
        event __DocExtFind_FindMenuPopupAskedEventHandler __DocExtFind_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocExtFind_FindNewAskedEventHandler __DocExtFind_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocExtFind_FindSelectInCodeEventHandler __DocExtFind_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocExtFind_NewFindEventHandler __DocExtFind_Event.NewFind { add { add_NewFind(value); } remove { remove_NewFind(value); } }
        event __DocExtFind_RefreshEventHandler __DocExtFind_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocExtFind_CollapseAllEventHandler __DocExtFind_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocExtFind_ExpandAllEventHandler __DocExtFind_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocExtFind_HistorySearchEventHandler __DocExtFind_Event.HistorySearch { add { add_HistorySearch(value); } remove { remove_HistorySearch(value); } }
        event __DocExtFind_HistoryReplaceEventHandler __DocExtFind_Event.HistoryReplace { add { add_HistoryReplace(value); } remove { remove_HistoryReplace(value); } }
        event __DocExtFind_ClearAllEventHandler __DocExtFind_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }
        event __DocExtFind_FindTextEventHandler __DocExtFind_Event.FindText { add { add_FindText(value); } remove { remove_FindText(value); } }
        event __DocExtFind_HighlightEventHandler __DocExtFind_Event.Highlight { add { add_Highlight(value); } remove { remove_Highlight(value); } }

        /// <summary>
        /// The cleanup that Dispose calls: unadvises every sink still connected and releases the
        /// connection point.
        /// </summary>
        private new void Finalize()
        {
            // The lock on the provider means two cleanups cannot interleave, and a cleanup cannot
            // overlap other code that locks the same provider.
            lock (this)
            {
                // The first cleanup sets m_ConnectionPoint to null. A later call therefore returns
                // here and does nothing, so calling Dispose twice is harmless.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper's cookie is the one its advise returned; unadvising it stops the
                // component calling that sink. This has to happen before the connection point is
                // released below.
                foreach (__DocExtFind_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The wrapper's reference to the connection point is released only after every
                // sink is unadvised, since Unadvise needs the connection point.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing both fields marks the provider as cleaned up, which is the state the
                // null check above tests for.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
