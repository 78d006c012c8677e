/*
 * Bridges COM connection-point events to .NET delegates for two event sources. Each class holds
 * its source object through a weak reference. It looks up one connection point the first time a
 * handler is added, and it advises a new sink helper for every handler added after that. Every add
 * and remove method locks on the provider instance and keeps the advise cookie on the helper. All
 * helpers go into a single list that every event of the class shares. Removing a handler unadvises
 * its helper, and when that helper was the only one left, the connection point is released and
 * both fields are cleared, so the next add runs Init again.
 */
namespace TalraNo
{
    using System;
    using System.Collections;
    using ComTypes = System.Runtime.InteropServices.ComTypes;
    
    
    [global::System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.InteropServices", "4.0.0.0")]
    internal sealed partial class __CXmlAnalyzer_EventProvider : __CXmlAnalyzer_Event, System.IDisposable
    {
        
        /// <summary>
        /// Source object cast to IConnectionPointContainer and held weakly, so the provider does
        /// not keep it alive; only Init reads it, through Target.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        
        /// <summary>
        /// Currently advised sink helpers, one per added handler, shared by both events of this
        /// class; null before the first add and after the last helper is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Set by Init; the add methods treat null as "not yet initialized", which also covers the
        /// state after the last helper was released.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Finds the connection point for the event interface named by tmpGuid and starts an empty
        /// helper list. It is called only from the add methods, under the lock, and only while
        /// m_ConnectionPoint is null.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            // Sixteen-byte identifier of the outgoing event interface, passed by ref as
            // FindConnectionPoint requires.
            System.Guid tmpGuid = new System.Guid(new byte[] {
                        20,
                        27,
                        31,
                        26,
                        105,
                        102,
                        148,
                        67,
                        164,
                        177,
                        245,
                        107,
                        233,
                        61,
                        22,
                        172});
            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref tmpGuid, out pConnectionPoint);
            // FindConnectionPoint above ran on the weak reference's Target, so the container had
            // to still be reachable when the first handler was added; its out value becomes the
            // shared connection point.
            m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pConnectionPoint));
            // A fresh list ensures helpers from an earlier, fully released connection are never
            // mixed with the new one.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call advises a separate helper, so adding the same handler twice makes two COM
        /// subscriptions and needs two removals.
        /// </summary>
        public void add_FindMenuPopupAsked(__CXmlAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            // Locking on the provider serializes adds and removes of every event, because they all
            // share the connection point and the helper list.
            lock (this)
            {
                // The first handler of either event, or the first one after the last removal,
                // triggers the lookup.
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __CXmlAnalyzer_SinkHelper tmpSinkHelper = new __CXmlAnalyzer_SinkHelper();
                int tmpCookie = 0;
                // Advise hands the helper to the source and returns the cookie that remove later
                // passes to Unadvise; the helper is advised before its delegate is assigned below.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = handler;
                // Listed only after Advise returned, so an Advise that throws leaves no entry
                // behind.
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Removes only the first helper whose delegate equals handler; an unknown handler, or a
        /// call made while the list is null, changes nothing.
        /// </summary>
        public void remove_FindMenuPopupAsked(__CXmlAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    // Count is taken before any removal; it decides below whether the connection
                    // point is kept or released.
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __CXmlAnalyzer_SinkHelper tmpSinkHelper = ((__CXmlAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        // Helpers created for the other event leave this field null and are
                        // skipped.
                        if ((((tmpSinkHelper.m_FindMenuPopupAskedDelegate != null) 
                            && tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)) 
                            == true))
                        {
                            // Removing inside the loop is harmless because every path through this
                            // branch breaks right after.
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            // The cookie saved at add time ends exactly this helper's
                            // subscription.
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: with one helper per event, tmpCount is 2, so the connection
                            // point stays; removing the remaining helper later sees tmpCount 1 and
                            // falls through to the release.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            // That was the last helper. The runtime callable wrapper of the
                            // connection point is released and both fields are reset, so a later
                            // add starts over in Init.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Same sequence as add_FindMenuPopupAsked, but this helper carries only the SelectInCode
        /// delegate.
        /// </summary>
        public void add_SelectInCode(__CXmlAnalyzer_SelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __CXmlAnalyzer_SinkHelper tmpSinkHelper = new __CXmlAnalyzer_SinkHelper();
                int tmpCookie = 0;
                // Each SelectInCode handler gets its own cookie, independent of helpers advised
                // for the other event.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_SelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Mirrors remove_FindMenuPopupAsked but matches on the SelectInCode delegate field.
        /// </summary>
        public void remove_SelectInCode(__CXmlAnalyzer_SelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __CXmlAnalyzer_SinkHelper tmpSinkHelper = ((__CXmlAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_SelectInCodeDelegate != null) 
                            && tmpSinkHelper.m_SelectInCodeDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // The count covers helpers of both events, so a remaining
                            // FindMenuPopupAsked helper keeps the connection point open.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Only records the source. The cast throws InvalidCastException if the object does not
        /// implement IConnectionPointContainer, and no connection point is looked up until a
        /// handler is added.
        /// </summary>
        public __CXmlAnalyzer_EventProvider(object objectWithConnectionPoints)
        {
            // Passing false creates a short weak reference, which stops tracking the object once
            // it is finalized.
            this.m_wkConnectionPointContainer = new System.WeakReference(((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(objectWithConnectionPoints)), false);
        }
        
        /// <summary>
        /// Looks up a non-public instance method named Finalize on the runtime type by reflection
        /// and invokes it, then tells the garbage collector not to finalize this object again.
        /// </summary>
        public void Dispose()
        {
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
    
    [global::System.Diagnostics.DebuggerStepThrough()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.InteropServices", "4.0.0.0")]
    internal sealed partial class __DocXMLAnalyzer_EventProvider : __DocXMLAnalyzer_Event, System.IDisposable
    {
        
        /// <summary>
        /// Weakly held source object; Init reads its Target only when the first handler is added.
        /// </summary>
        private System.WeakReference m_wkConnectionPointContainer;
        
        /// <summary>
        /// One list for all seven events of this class, so the connection point is released only
        /// when the helper removed is the last one across every event.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null until Init runs and again after the last helper is removed; every add method tests
        /// it.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Same lookup as the first class, against a different event interface; it must run under
        /// the lock held by an add method.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            // Identifier of this source's event interface, distinct from the one the first class
            // looks up.
            System.Guid tmpGuid = new System.Guid(new byte[] {
                        241,
                        93,
                        58,
                        109,
                        213,
                        66,
                        161,
                        64,
                        139,
                        59,
                        224,
                        12,
                        135,
                        253,
                        86,
                        117});
            ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref tmpGuid, out pConnectionPoint);
            // The out value is kept as the connection point shared by all seven events.
            m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pConnectionPoint));
            // Replaces any earlier list, which remove has already set to null.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Creates and advises a new helper per call; duplicate additions are not merged.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocXMLAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                // The cookie returned here is the only key remove uses to end this subscription.
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                tmpSinkHelper.m_FindMenuPopupAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Scans helpers in insertion order and stops at the first whose FindMenuPopupAsked
        /// delegate equals handler.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocXMLAnalyzer_FindMenuPopupAskedEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_FindMenuPopupAskedDelegate != null) 
                            && tmpSinkHelper.m_FindMenuPopupAskedDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Any helper still listed, whatever its event, keeps the shared
                            // connection point alive.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Lazily initializes, then advises a helper that carries only the FindNewAsked delegate.
        /// </summary>
        public void add_FindNewAsked(__DocXMLAnalyzer_FindNewAskedEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Every other delegate field of this helper stays null, so remove methods for
                // other events never match it.
                tmpSinkHelper.m_FindNewAskedDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Matches the FindNewAsked field only; helpers created for other events are skipped
        /// because that field is null on them.
        /// </summary>
        public void remove_FindNewAsked(__DocXMLAnalyzer_FindNewAskedEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_FindNewAskedDelegate != null) 
                            && tmpSinkHelper.m_FindNewAskedDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: with three helpers listed, tmpCount is 3 and the loop
                            // breaks after unadvising; only a count of 1 reaches the release.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Same add sequence, storing the handler in the FindSelectInCode field of a new helper.
        /// </summary>
        public void add_FindSelectInCode(__DocXMLAnalyzer_FindSelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // The delegate is assigned after Advise, while the lock is still held.
                tmpSinkHelper.m_FindSelectInCodeDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Removes one FindSelectInCode subscription; later duplicates of the same handler stay
        /// advised.
        /// </summary>
        public void remove_FindSelectInCode(__DocXMLAnalyzer_FindSelectInCodeEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_FindSelectInCodeDelegate != null) 
                            && tmpSinkHelper.m_FindSelectInCodeDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            // Unadvise runs before the release below, so the last subscription
                            // ends before the connection point is released.
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Advises a new helper for a NewXmlAnalysis handler, first running Init if no connection
        /// point is held.
        /// </summary>
        public void add_NewXmlAnalysis(__DocXMLAnalyzer_NewXmlAnalysisEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Only this field is set on the new helper.
                tmpSinkHelper.m_NewXmlAnalysisDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// A null or unknown handler finds no match, because the delegate test requires a non-null
        /// stored delegate equal to it.
        /// </summary>
        public void remove_NewXmlAnalysis(__DocXMLAnalyzer_NewXmlAnalysisEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_NewXmlAnalysisDelegate != null) 
                            && tmpSinkHelper.m_NewXmlAnalysisDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // A tmpCount greater than 1 means other subscriptions remain in the
                            // shared list.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Refresh handlers follow the same one-helper-per-handler rule.
        /// </summary>
        public void add_Refresh(__DocXMLAnalyzer_RefreshEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // The helper is added to the list next, which is what remove searches later.
                tmpSinkHelper.m_RefreshDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Removes the first matching Refresh subscription and, if it was the only helper, releases
        /// the connection point.
        /// </summary>
        public void remove_Refresh(__DocXMLAnalyzer_RefreshEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_RefreshDelegate != null) 
                            && tmpSinkHelper.m_RefreshDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            // After this release, m_aEventSinkHelpers is null, so removes do
                            // nothing until an add runs Init again.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Subscribes a CollapseAll handler through a new helper and cookie.
        /// </summary>
        public void add_CollapseAll(__DocXMLAnalyzer_CollapseAllEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // Stored on the helper so remove_CollapseAll can find it by delegate equality.
                tmpSinkHelper.m_CollapseAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Delegate Equals compares target and method, so a different delegate instance wrapping
        /// the same method on the same object still matches.
        /// </summary>
        public void remove_CollapseAll(__DocXMLAnalyzer_CollapseAllEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_CollapseAllDelegate != null) 
                            && tmpSinkHelper.m_CollapseAllDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Helpers for ExpandAll, Refresh or any other event also count here.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Subscribes an ExpandAll handler, initializing the connection point first if needed.
        /// </summary>
        public void add_ExpandAll(__DocXMLAnalyzer_ExpandAllEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // The handler is kept alive by the helper for as long as the helper stays listed.
                tmpSinkHelper.m_ExpandAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Ends one ExpandAll subscription; both fields are cleared only if no other helper
        /// remains.
        /// </summary>
        public void remove_ExpandAll(__DocXMLAnalyzer_ExpandAllEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_ExpandAllDelegate != null) 
                            && tmpSinkHelper.m_ExpandAllDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            // Reached only when tmpCount was 1, so the list is empty and is
                            // dropped together with the connection point.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Subscribes a ClearAll handler on the connection point shared with the other six events.
        /// </summary>
        public void add_ClearAll(__DocXMLAnalyzer_ClearAllEventHandler handler)
        {
            lock (this)
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }
                __DocXMLAnalyzer_SinkHelper tmpSinkHelper = new __DocXMLAnalyzer_SinkHelper();
                int tmpCookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out tmpCookie);
                tmpSinkHelper.m_dwCookie = tmpCookie;
                // The helper now carries the cookie and the ClearAll delegate together.
                tmpSinkHelper.m_ClearAllDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }
        
        /// <summary>
        /// Same removal rule: first match only, with release when it was the sole helper.
        /// </summary>
        public void remove_ClearAll(__DocXMLAnalyzer_ClearAllEventHandler handler)
        {
            lock (this)
            {
                if ((m_aEventSinkHelpers != null))
                {
                    int tmpCount = m_aEventSinkHelpers.Count;
                    for (int tmpIndex = 0; (tmpIndex < tmpCount); tmpIndex = (tmpIndex + 1))
                    {
                        __DocXMLAnalyzer_SinkHelper tmpSinkHelper = ((__DocXMLAnalyzer_SinkHelper)(m_aEventSinkHelpers[tmpIndex]));
                        if ((((tmpSinkHelper.m_ClearAllDelegate != null) 
                            && tmpSinkHelper.m_ClearAllDelegate.Equals(handler)) 
                            == true))
                        {
                            m_aEventSinkHelpers.RemoveAt(tmpIndex);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // Example: removing ClearAll when it is the only subscription gives
                            // tmpCount 1, which skips this break and releases the connection
                            // point.
                            if ((tmpCount > 1))
                            {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Stores the source weakly; the cast fails at once if the object does not implement
        /// IConnectionPointContainer.
        /// </summary>
        public __DocXMLAnalyzer_EventProvider(object objectWithConnectionPoints)
        {
            this.m_wkConnectionPointContainer = new System.WeakReference(((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(objectWithConnectionPoints)), false);
        }
        
        /// <summary>
        /// Runs the Finalize method found by reflection, then suppresses finalization so it does
        /// not run a second time.
        /// </summary>
        public void Dispose()
        {
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
