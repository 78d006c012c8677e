/*
 * Connects two COM event sources to .NET delegates through the standard connection-point protocol.
 * Each event provider wraps an object that must implement IConnectionPointContainer and looks up
 * its connection point only on the first subscription. For every added handler it creates a new
 * sink helper, advises it to that connection point and keeps it in a list with the returned
 * cookie. The COM source then calls methods on the sink helpers, and each helper passes a call on
 * only if it holds a delegate for that event. Removing a handler unadvises and drops the first
 * matching helper, and removing the last one releases the connection point so the next
 * subscription starts over.
 */
using System;
using System.Runtime.InteropServices;

namespace LordaRex
{
    /// <summary>
    /// Receives calls on the code-analyzer event interface. The provider creates one instance per
    /// subscribed handler and fills just one of its three delegate slots, so the other two methods
    /// do nothing when called. ClassInterface None stops COM from generating a class interface, so
    /// the object is reached only through the event interface it implements. FHidden keeps the type
    /// out of type-library browsers.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CCodeAnalyzer_SinkHelper : __CCodeAnalyzer
    {
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise for this helper. The provider passes it back
        /// to Unadvise to disconnect exactly this sink. It stays zero until the provider stores the
        /// real value after advising.
        /// </summary>
        public int m_dwCookie = 0;
        /// <summary>
        /// Handler slot filled only by add_MenuPopupAsked. It stays null on helpers created for the
        /// other two events.
        /// </summary>
        public __CCodeAnalyzer_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate = null;
        /// <summary>
        /// Handler slot filled only by add_OperationAsked.
        /// </summary>
        public __CCodeAnalyzer_OperationAskedEventHandler m_OperationAskedDelegate = null;
        /// <summary>
        /// Handler slot filled only by add_BrowseInCodeAsked.
        /// </summary>
        public __CCodeAnalyzer_BrowseInCodeAskedEventHandler m_BrowseInCodeAskedDelegate = null;

        /// <summary>
        /// Internal, so only code in this assembly, such as the providers below, can create
        /// helpers. The fields are filled in after construction.
        /// </summary>
        internal __CCodeAnalyzer_SinkHelper()
        {
        }

        /// <summary>
        /// Each helper is advised for the whole interface, so the source can call this method on
        /// helpers registered for OperationAsked or BrowseInCodeAsked. The null check turns those
        /// calls into no-ops. All eight arguments reach the handler unchanged.
        /// </summary>
        public void MenuPopupAsked(float x, float y, bool isUpdatable, bool hasConstraint, int SecondaryType, bool SpecialFunctionEnabled, bool Ignored, String Description)
        {
            if (m_MenuPopupAskedDelegate != null)
                m_MenuPopupAskedDelegate(x, y, isUpdatable, hasConstraint, SecondaryType, SpecialFunctionEnabled, Ignored, Description);
        }

        /// <summary>
        /// Operation arrives as a 16-bit short and Param as a string, and both go straight to the
        /// handler without checks.
        /// </summary>
        public void OperationAsked(short Operation, String Param)
        {
            if (m_OperationAskedDelegate != null)
                m_OperationAskedDelegate(Operation, Param);
        }

        /// <summary>
        /// docFile is an EnvDTE automation ProjectItem. StrBegin and StrEnd are passed through
        /// untouched, and nothing here checks that they form a valid range.
        /// </summary>
        public void BrowseInCodeAsked(EnvDTE.ProjectItem docFile, int StrBegin, int StrEnd)
        {
            if (m_BrowseInCodeAskedDelegate != null)
                m_BrowseInCodeAskedDelegate(docFile, StrBegin, StrEnd);
        }
    }

    internal sealed partial class __CCodeAnalyzer_EventProvider : __CCodeAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Connection point for the event interface. It is null before the first subscription and
        /// again after the last one is removed, and every add_* method tests it to decide whether
        /// Init must run.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint = null;
        /// <summary>
        /// Set once by the constructor and kept for the provider's lifetime, so Init can look the
        /// connection point up again after it has been released.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer = null;
        /// <summary>
        /// Holds one sink helper per active subscription, in the order they were added. Init
        /// creates it and removal sets it back to null together with m_ConnectionPoint, so the two
        /// fields are null or non-null together.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers = null;

        /// <summary>
        /// Asks the container for the connection point of the outgoing interface whose ID is built
        /// from the byte array, then starts an empty helper list. A failing FindConnectionPoint
        /// throws a COMException before either field is assigned, so both stay null and a later
        /// subscription tries again.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
            // The sixteen bytes are the interface ID in System.Guid's byte-array layout. Changing
            // any byte makes the lookup ask for a different interface.
            System.Guid tmp2 = new System.Guid(new byte[] { 0x41, 0xC4, 0xA8, 0x87, 0xB9, 0xA5, 0x3A, 0x44, 0x9B, 0xA0, 0x2A, 0xB8, 99, 0xE2, 0xD9, 0xE2 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp2, out tmp);
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)tmp;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Subscribes a handler by advising a new sink helper while holding a lock on this
        /// provider. Each call adds its own helper and cookie. Adding the same handler twice gives
        /// two subscriptions, and it runs twice per event until both are removed.
        /// </summary>
        public void add_MenuPopupAsked(__CCodeAnalyzer_MenuPopupAskedEventHandler handler)
        {
            // Locking on this serialises every add and remove on the provider. Two first
            // subscriptions therefore cannot both see a null connection point and run Init twice,
            // and the list is never changed by two of these methods at once.
            System.Threading.Monitor.Enter(this);
            try
            {
                // Re-runs Init after the last helper was removed, since removal nulls the
                // connection point.
                if (m_ConnectionPoint == null)
                    Init();
                __CCodeAnalyzer_SinkHelper sinkHelper = new __CCodeAnalyzer_SinkHelper();
                int cookie = 0;
                // Advise happens before the helper goes into the list. If it throws, the helper is
                // never stored and the finally block still releases the lock.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_MenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Scans the helpers from the front and removes only the first one whose MenuPopupAsked
        /// slot equals handler, then unadvises it by its cookie. Delegate equality compares target
        /// and method, so a separately created delegate for the same method and object also
        /// matches. An unknown handler, or a call when no list exists, changes nothing.
        /// </summary>
        public void remove_MenuPopupAsked(__CCodeAnalyzer_MenuPopupAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    // cnt is the count taken before removal. The loop breaks right after RemoveAt,
                    // so the shortened list is never indexed past its end.
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __CCodeAnalyzer_SinkHelper sinkHelper = (__CCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_MenuPopupAskedDelegate != null) && (sinkHelper.m_MenuPopupAskedDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // cnt <= 1 means the helper just removed was the only one. With two
                            // subscribers cnt is 2 and the connection stays. Removing the
                            // remaining one later sees cnt 1, releases the connection point and
                            // nulls both fields, and the next add calls Init again.
                            if (cnt <= 1)
                            {
                                // ReleaseComObject drops the runtime wrapper's reference to the
                                // connection point now rather than at garbage collection.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same subscription steps as add_MenuPopupAsked, but the handler goes in the
        /// OperationAsked slot. Helpers for all three events share one list and one connection
        /// point.
        /// </summary>
        public void add_OperationAsked(__CCodeAnalyzer_OperationAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __CCodeAnalyzer_SinkHelper sinkHelper = new __CCodeAnalyzer_SinkHelper();
                int cookie = 0;
                // The source sees one advised sink per subscription, whichever event it was made
                // for.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_OperationAskedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches only on the OperationAsked slot, so helpers holding handlers for the other two
        /// events are skipped even though they share the list.
        /// </summary>
        public void remove_OperationAsked(__CCodeAnalyzer_OperationAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __CCodeAnalyzer_SinkHelper sinkHelper = (__CCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_OperationAskedDelegate != null) && (sinkHelper.m_OperationAskedDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // The count covers helpers of every event, so the connection point is
                            // kept while any MenuPopupAsked or BrowseInCodeAsked subscription
                            // remains.
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Third subscription path of this provider. Like the others, on first use it runs Init,
        /// which throws if the wrapped object has no connection point for the interface.
        /// </summary>
        public void add_BrowseInCodeAsked(__CCodeAnalyzer_BrowseInCodeAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __CCodeAnalyzer_SinkHelper sinkHelper = new __CCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_BrowseInCodeAskedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one subscription per call, so a handler added n times needs n calls to be fully
        /// detached.
        /// </summary>
        public void remove_BrowseInCodeAsked(__CCodeAnalyzer_BrowseInCodeAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __CCodeAnalyzer_SinkHelper sinkHelper = (__CCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_BrowseInCodeAskedDelegate != null) && (sinkHelper.m_BrowseInCodeAskedDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Reached only when the list held one helper before this removal and
                            // is now empty.
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Keeps the event source as a connection-point container. The cast throws
        /// InvalidCastException for an object that does not implement IConnectionPointContainer. No
        /// connection is made until the first add_* call.
        /// </summary>
        public __CCodeAnalyzer_EventProvider(object objectWithEvents)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)objectWithEvents;
        }

        /// <summary>
        /// Runs the non-public Finalize method that reflection finds on the runtime type.
        /// GC.SuppressFinalize then stops the garbage collector from calling it again.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Receives calls on the document code-analyzer interface. Its provider makes one instance per
    /// subscription and fills only that subscription's slot among the eight delegates. It carries
    /// the same COM visibility attributes as the code-analyzer sink helper.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __DocCodeAnalyzer_SinkHelper : __DocCodeAnalyzer
    {
        /// <summary>
        /// Advise cookie for this helper, which the provider uses to unadvise it.
        /// </summary>
        public int m_dwCookie = 0;
        /// <summary>
        /// Eight delegate slots, one per event of the interface. All start null, and the provider
        /// sets one of them after advising.
        /// </summary>
        public __DocCodeAnalyzer_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate = null;
        public __DocCodeAnalyzer_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate = null;
        public __DocCodeAnalyzer_NewFindCAEventHandler m_NewFindCADelegate = null;
        public __DocCodeAnalyzer_RefreshEventHandler m_RefreshDelegate = null;
        public __DocCodeAnalyzer_CollapseAllEventHandler m_CollapseAllDelegate = null;
        public __DocCodeAnalyzer_ExpandAllEventHandler m_ExpandAllDelegate = null;
        public __DocCodeAnalyzer_HighlightEventHandler m_HighlightDelegate = null;
        public __DocCodeAnalyzer_ClearAllEventHandler m_ClearAllDelegate = null;

        /// <summary>
        /// Internal, so only code in this assembly can create helpers; the provider fills the
        /// fields afterwards.
        /// </summary>
        internal __DocCodeAnalyzer_SinkHelper()
        {
        }

        /// <summary>
        /// Every argument is passed by reference, so values a handler assigns to x, y, isUpdatable,
        /// secondaryType, specialFunctionEnabled or description go back to the caller. Without a
        /// handler they come back unchanged.
        /// </summary>
        public void FindMenuPopupAsked(ref float x, ref float y, ref bool isUpdatable, ref int secondaryType, ref bool specialFunctionEnabled, ref String description)
        {
            if (m_FindMenuPopupAskedDelegate != null)
                m_FindMenuPopupAskedDelegate(ref x, ref y, ref isUpdatable, ref secondaryType, ref specialFunctionEnabled, ref description);
        }

        /// <summary>
        /// docFile is an untyped ref object, so the handler receives whatever the source passes and
        /// may replace it.
        /// </summary>
        public void FindSelectInCode(ref object docFile)
        {
            if (m_FindSelectInCodeDelegate != null)
                m_FindSelectInCodeDelegate(ref docFile);
        }

        /// <summary>
        /// NewFindCA, Refresh, CollapseAll, ExpandAll and ClearAll carry no data. Each only runs
        /// its handler if this helper was created for that event.
        /// </summary>
        public void NewFindCA()
        {
            if (m_NewFindCADelegate != null)
                m_NewFindCADelegate();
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

        /// <summary>
        /// The parameter shares the method's name. The handler may change the flag, and the new
        /// value goes back to the caller.
        /// </summary>
        public void Highlight(ref bool Highlight)
        {
            if (m_HighlightDelegate != null)
                m_HighlightDelegate(ref Highlight);
        }

        /// <summary>
        /// A no-op on every helper not created by add_ClearAll.
        /// </summary>
        public void ClearAll()
        {
            if (m_ClearAllDelegate != null)
                m_ClearAllDelegate();
        }
    }

    internal sealed partial class __DocCodeAnalyzer_EventProvider : __DocCodeAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Null until the first subscription and after the last removal. add_* methods test it to
        /// decide whether to call Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint = null;
        /// <summary>
        /// Assigned only in the constructor, so the connection point can be found again after a
        /// release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer = null;
        /// <summary>
        /// Active sink helpers for all eight events together. Init creates it and removal clears it
        /// together with the connection point.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers = null;

        /// <summary>
        /// Same lookup as the code-analyzer provider's Init, but with its own interface ID, so the
        /// two providers attach to different connection points even when they wrap the same object.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmp = null;
            // Byte-array form of this provider's interface ID. It must match an interface the
            // source advertises, or FindConnectionPoint fails.
            System.Guid tmp2 = new System.Guid(new byte[] { 0x96, 0xDC, 0x2B, 0xAE, 0x77, 0x93, 0x87, 0x49, 0x93, 0xA4, 0x2E, 0x25, 4, 9, 0x2A, 0xF3 });
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp2, out tmp);
            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)tmp;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Creates and advises a fresh helper for this handler under the provider lock. All eight
        /// add methods follow this pattern and differ only in which delegate slot they fill.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocCodeAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                // The returned cookie is the only handle the provider keeps for disconnecting this
                // helper later.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Finds the first helper whose FindMenuPopupAsked slot equals handler and unadvises it. A
        /// null handler matches nothing, because Equals on a delegate returns false for null.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocCodeAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_FindMenuPopupAskedDelegate != null) && (sinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Release happens only when the removed helper was the sole entry,
                            // counting helpers for all eight events.
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Stores the handler in the FindSelectInCode slot. The ref docFile argument then reaches
        /// it through the helper.
        /// </summary>
        public void add_FindSelectInCode(__DocCodeAnalyzer_FindSelectInCodeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_FindSelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Leaves helpers for other events untouched even if they hold the same delegate instance
        /// in another slot.
        /// </summary>
        public void remove_FindSelectInCode(__DocCodeAnalyzer_FindSelectInCodeEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_FindSelectInCodeDelegate != null) && (sinkHelper.m_FindSelectInCodeDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes a parameterless handler for NewFindCA; the steps match the other add methods.
        /// </summary>
        public void add_NewFindCA(__DocCodeAnalyzer_NewFindCAEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_NewFindCADelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Only the first equal NewFindCA handler is removed, and duplicates need further calls.
        /// </summary>
        public void remove_NewFindCA(__DocCodeAnalyzer_NewFindCAEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_NewFindCADelegate != null) && (sinkHelper.m_NewFindCADelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a Refresh subscription, running Init first if no connection point is held.
        /// </summary>
        public void add_Refresh(__DocCodeAnalyzer_RefreshEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_RefreshDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Disconnects one Refresh subscription by its stored cookie.
        /// </summary>
        public void remove_Refresh(__DocCodeAnalyzer_RefreshEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_RefreshDelegate != null) && (sinkHelper.m_RefreshDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a CollapseAll subscription with its own helper and cookie.
        /// </summary>
        public void add_CollapseAll(__DocCodeAnalyzer_CollapseAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_CollapseAllDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Searches only the CollapseAll slot of each helper.
        /// </summary>
        public void remove_CollapseAll(__DocCodeAnalyzer_CollapseAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_CollapseAllDelegate != null) && (sinkHelper.m_CollapseAllDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds an ExpandAll subscription. The lock also keeps it from overlapping a concurrent
        /// removal that might null the list.
        /// </summary>
        public void add_ExpandAll(__DocCodeAnalyzer_ExpandAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ExpandAllDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Searches only the ExpandAll slot, and stops at the first match.
        /// </summary>
        public void remove_ExpandAll(__DocCodeAnalyzer_ExpandAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_ExpandAllDelegate != null) && (sinkHelper.m_ExpandAllDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a Highlight subscription. The handler receives the flag by reference through the
        /// helper.
        /// </summary>
        public void add_Highlight(__DocCodeAnalyzer_HighlightEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_HighlightDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes one Highlight subscription and releases the connection point if it was the last
        /// helper of any kind.
        /// </summary>
        public void remove_Highlight(__DocCodeAnalyzer_HighlightEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_HighlightDelegate != null) && (sinkHelper.m_HighlightDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Adds a ClearAll subscription, the last of the eight event slots.
        /// </summary>
        public void add_ClearAll(__DocCodeAnalyzer_ClearAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint == null)
                    Init();
                __DocCodeAnalyzer_SinkHelper sinkHelper = new __DocCodeAnalyzer_SinkHelper();
                int cookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ClearAllDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes the first helper holding an equal ClearAll handler and unadvises it.
        /// </summary>
        public void remove_ClearAll(__DocCodeAnalyzer_ClearAllEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int cnt = m_aEventSinkHelpers.Count;
                    for (int index = 0; index < cnt; index++)
                    {
                        __DocCodeAnalyzer_SinkHelper sinkHelper = (__DocCodeAnalyzer_SinkHelper)m_aEventSinkHelpers[index];
                        if ((sinkHelper.m_ClearAllDelegate != null) && (sinkHelper.m_ClearAllDelegate.Equals(handler) == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (cnt <= 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Casts the source object to IConnectionPointContainer and throws InvalidCastException if
        /// it does not implement it. The connection point is looked up later, on the first add.
        /// </summary>
        public __DocCodeAnalyzer_EventProvider(object objectWithEvents)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)objectWithEvents;
        }

        /// <summary>
        /// Invokes the Finalize method that reflection finds on the runtime type, then suppresses
        /// finalization so the runtime does not call it a second time.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
