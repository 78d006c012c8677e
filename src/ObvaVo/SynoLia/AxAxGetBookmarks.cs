/*
 * Connects COM connection-point events to .NET delegates for two event sources, one class per
 * source. Each add_ method lazily asks a weakly held IConnectionPointContainer for one connection
 * point, creates a new sink helper, advises it, and stores the returned cookie and the handler on
 * that helper. Each remove_ method scans the shared helper list for the first helper whose slot
 * for that event equals the handler, unadvises it, and releases the connection point when that
 * helper was the last one. The connection point and helper list are shared by every event of a
 * class. Add and remove calls on one instance are serialized by locking the instance.
 */
namespace SynoLia
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    internal sealed partial class __CBrowser_EventProvider : __CBrowser_Event, IDisposable
    {
        // Fields
        private WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// One sink helper per subscribed handler, for any event kind, in subscription order; Init
        /// creates it and it is set back to null when the last helper is removed, so null means no
        /// live subscription.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until the first add call runs Init, and null again after the last remove releases
        /// it; add methods test this field, remove methods test the list, and both fields are reset
        /// together.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint = null;

        // Methods
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_FindMenuPopupAsked(__CBrowser_FindMenuPopupAskedEventHandler handler)
        {
            // Lazy setup: the first subscription after construction, or after a full teardown,
            // fetches the connection point and a fresh list.
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            // Each handler gets its own helper and its own Advise call, so two handlers mean two
            // separate sinks on the COM side, each with its own cookie.
            __CBrowser_SinkHelper helper = new __CBrowser_SinkHelper();
            int pdwCookie = 0;
            // Advise registers the helper as a sink and returns a cookie; if it throws, the helper
            // never reaches the list, so there is nothing to undo.
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            // Unadvise needs this cookie, so it is kept on the helper for the matching remove
            // call.
            helper.m_dwCookie = pdwCookie;
            // Only this delegate slot is set; the helper's other slots stay null, which is how
            // remove methods tell helpers of different events apart.
            helper.m_FindMenuPopupAskedDelegate = handler;
            // Duplicates are not checked: adding the same delegate twice leaves two helpers, and
            // each remove call detaches one of them.
            this.m_aEventSinkHelpers.Add(helper);
        }

        /// <summary>
        /// Synchronized locks on this instance, so add and remove calls on one provider never
        /// interleave over the shared list and connection point.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_SelectInCode(__CBrowser_SelectInCodeEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            // Same steps as add_FindMenuPopupAsked, but the helper's only non-null slot is the
            // SelectInCode delegate.
            __CBrowser_SinkHelper helper = new __CBrowser_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            helper.m_SelectInCodeDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        /// <summary>
        /// Only the container is kept, and weakly, so the provider does not keep the COM object
        /// reachable; the cast throws InvalidCastException if RCW does not support
        /// IConnectionPointContainer.
        /// </summary>
        public __CBrowser_EventProvider(object RCW)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) RCW);
        }

        /// <summary>
        /// Runs this class's Finalize directly, then tells the garbage collector not to run the
        /// finalizer again.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Called only from add methods while the instance lock is held; it reads the container
        /// through the weak reference, so the COM object must still be alive at the first
        /// subscription.
        /// </summary>
        private void Init()
        {
            IConnectionPoint value = null;
            // This GUID selects which outgoing interface's connection point the container returns.
            Guid guid = new Guid(0x2e0cf703, 0x16c4, 0x489b, 0x94, 0xf4, 0x5e, 140, 30, 0x93, 0xba, 0x26);
            ((IConnectionPointContainer)this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref guid, out value);
            this.m_ConnectionPoint = (IConnectionPoint)value;
            // Starts from an empty list; Init only runs while m_ConnectionPoint is null, which
            // remove methods set only once the list is empty.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_FindMenuPopupAsked(__CBrowser_FindMenuPopupAskedEventHandler handler)
        {
            // A null list means nothing is subscribed, either because Init never ran or because
            // the last helper was already removed, so the call does nothing.
            if (this.m_aEventSinkHelpers != null)
            {
                // The count captured here stays valid because the loop breaks right after its
                // single RemoveAt, so indices never shift mid-scan.
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __CBrowser_SinkHelper helper = (__CBrowser_SinkHelper)this.m_aEventSinkHelpers[i];
                    // Helpers for other events have a null slot here and are skipped;
                    // Delegate.Equals compares target and method, so a fresh delegate over the
                    // same method and object still matches.
                    if (((helper.m_FindMenuPopupAskedDelegate != null) && helper.m_FindMenuPopupAskedDelegate.Equals(handler)))
                    {
                        // Only the first match is removed; a handler added twice needs two remove
                        // calls.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // Unadvise with the stored cookie stops the COM source from calling this
                        // helper.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // count is the size before removal, so count <= 1 means the list is now
                        // empty. Example: one FindMenuPopupAsked and one SelectInCode helper give
                        // count 2; removing one keeps the connection point, and removing the other
                        // sees count 1 and tears down.
                        if (count <= 1)
                        {
                            // Releasing the connection point and nulling both fields returns the
                            // provider to its starting state, so a later add runs Init again.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_SelectInCode(__CBrowser_SelectInCodeEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                // Same scan as remove_FindMenuPopupAsked, matched on the SelectInCode slot
                // instead.
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __CBrowser_SinkHelper helper = (__CBrowser_SinkHelper)this.m_aEventSinkHelpers[i];
                    if (((helper.m_SelectInCodeDelegate != null) && helper.m_SelectInCodeDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // The count covers helpers of both events, so removing the last
                        // SelectInCode handler keeps the connection point while any
                        // FindMenuPopupAsked helper remains.
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }
    }

    internal sealed partial class __DocBookmarks_EventProvider : __DocBookmarks_Event, IDisposable
    {
        // Fields
        private WeakReference m_wkConnectionPointContainer;

        /// <summary>
        /// Mixes helpers for all nine events of this source; which slot is non-null on a helper
        /// says which event it serves.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Shared by all nine add and remove pairs; one Init serves every event until the last
        /// helper of any kind is removed.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint = null;

        // Methods
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_ClearAll(__DocBookmarks_ClearAllEventHandler handler)
        {
            // Whichever of the nine add methods runs first performs Init; later adds reuse the
            // connection point.
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            // Even when one handler is wired to several events, each add makes a separate Advise
            // and a separate cookie.
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // Only the ClearAll slot is filled, so remove_ClearAll is the only remove method that
            // can match this helper.
            helper.m_ClearAllDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_CollapseAll(__DocBookmarks_CollapseAllEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // Helper whose sole delegate is the CollapseAll one; it counts toward the shared list
            // size that decides teardown.
            helper.m_CollapseAllDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_ExpandAll(__DocBookmarks_ExpandAllEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // ExpandAll slot only; matched later by remove_ExpandAll through this same slot.
            helper.m_ExpandAllDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_FindMenuPopupAsked(__DocBookmarks_FindMenuPopupAskedEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // This FindMenuPopupAsked helper belongs to this class's list and is separate from the
            // same-named event in the other provider.
            helper.m_FindMenuPopupAskedDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_FindNewAsked(__DocBookmarks_FindNewAskedEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // FindNewAsked slot only; the cookie above lets remove_FindNewAsked detach exactly
            // this sink.
            helper.m_FindNewAskedDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_FindSelectInCode(__DocBookmarks_FindSelectInCodeEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // FindSelectInCode slot only.
            helper.m_FindSelectInCodeDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_NewFindBmk(__DocBookmarks_NewFindBmkEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // NewFindBmk slot only.
            helper.m_NewFindBmkDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_Refresh(__DocBookmarks_RefreshEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // Refresh slot only.
            helper.m_RefreshDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void add_Highlight(__DocBookmarks_HighlightEventHandler handler)
        {
            if (this.m_ConnectionPoint == null)
            {
                this.Init();
            }

            __DocBookmarks_SinkHelper helper = new __DocBookmarks_SinkHelper();
            int pdwCookie = 0;
            this.m_ConnectionPoint.Advise(helper, out pdwCookie);
            helper.m_dwCookie = pdwCookie;
            // Highlight slot only; as with every add here, the helper joins the list only after
            // Advise succeeds.
            helper.m_HighlightDelegate = handler;
            this.m_aEventSinkHelpers.Add(helper);
        }

        /// <summary>
        /// Keeps a weak reference to the container, as the other provider does; the cast fails with
        /// InvalidCastException if RCW lacks IConnectionPointContainer.
        /// </summary>
        public __DocBookmarks_EventProvider(object RCW)
        {
            this.m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer) RCW);
        }

        /// <summary>
        /// Cleanup runs through this class's Finalize; SuppressFinalize then keeps the garbage
        /// collector from calling it again.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        private void Init()
        {
            IConnectionPoint value = null;
            // This GUID, given in string form, selects the connection point for this source's
            // outgoing interface.
            Guid guid = new Guid("151A1813-E121-4733-A777-A4925F402C88");
            ((IConnectionPointContainer)this.m_wkConnectionPointContainer.Target).FindConnectionPoint(ref guid, out value);
            this.m_ConnectionPoint = (IConnectionPoint)value;
            // A fresh list after each full teardown, so helpers from earlier subscriptions never
            // carry over.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_ClearAll(__DocBookmarks_ClearAllEventHandler handler)
        {
            // Nothing is subscribed while the list is null, so the call returns without touching
            // the connection point.
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // Helpers for the other eight events have a null ClearAll slot and are passed
                    // over.
                    if (((helper.m_ClearAllDelegate != null) && helper.m_ClearAllDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // Teardown waits until the list holds no helpers of any kind. Example:
                        // with ClearAll and Refresh helpers (count 2), removing ClearAll keeps the
                        // connection point alive for Refresh.
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_CollapseAll(__DocBookmarks_CollapseAllEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // Matches only helpers made by add_CollapseAll; unmatched handlers leave the
                    // list and connection point unchanged.
                    if (((helper.m_CollapseAllDelegate != null) && helper.m_CollapseAllDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_ExpandAll(__DocBookmarks_ExpandAllEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // Matches on the ExpandAll slot; the first equal delegate wins.
                    if (((helper.m_ExpandAllDelegate != null) && helper.m_ExpandAllDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_FindMenuPopupAsked(__DocBookmarks_FindMenuPopupAskedEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // The scan covers every helper in the shared list, but only FindMenuPopupAsked
                    // helpers can match.
                    if (((helper.m_FindMenuPopupAskedDelegate != null) && helper.m_FindMenuPopupAskedDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_FindNewAsked(__DocBookmarks_FindNewAskedEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // FindNewAsked slot comparison; a null slot on a helper marks it as belonging
                    // to another event.
                    if (((helper.m_FindNewAskedDelegate != null) && helper.m_FindNewAskedDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_FindSelectInCode(__DocBookmarks_FindSelectInCodeEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // FindSelectInCode slot comparison, first match only.
                    if (((helper.m_FindSelectInCodeDelegate != null) && helper.m_FindSelectInCodeDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_Highlight(__DocBookmarks_HighlightEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // Highlight slot comparison; a handler added twice is removed one helper per
                    // call.
                    if (((helper.m_HighlightDelegate != null) && helper.m_HighlightDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // count <= 1 means the removed helper was the only one left, so the
                        // connection point is released and both fields reset.
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_NewFindBmk(__DocBookmarks_NewFindBmkEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // NewFindBmk slot comparison.
                    if (((helper.m_NewFindBmkDelegate != null) && helper.m_NewFindBmkDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public void remove_Refresh(__DocBookmarks_RefreshEventHandler handler)
        {
            if (this.m_aEventSinkHelpers != null)
            {
                int count = this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    __DocBookmarks_SinkHelper helper = (__DocBookmarks_SinkHelper)this.m_aEventSinkHelpers[i];
                    // Refresh slot comparison.
                    if (((helper.m_RefreshDelegate != null) && helper.m_RefreshDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count <= 1)
                        {
                            // After this release, the next add call of any event kind runs Init
                            // again and gets a new connection point and list.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        // Leaves the loop at once, so the captured count never indexes past the
                        // shortened list.
                        break;
                    }
                }
            }
        }
    }
}
