/*
 * Lets managed code subscribe to the four events of a COM event source by pairing each handler
 * with a sink object registered on a connection point. The constructor only stores the container;
 * the first add calls Init, which finds the connection point and creates the shared list of sinks.
 * Each add wraps its handler in a new __CDesignerAnalyzer_SinkHelper, advises it and keeps it
 * together with its cookie. Each remove finds the first sink holding an equal handler, unadvises
 * it and drops it. When the last sink goes, both the connection point and the list are reset, so a
 * later add starts over with Init. All add and remove calls lock on the instance.
 */
namespace LorleRel
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Threading;

    internal sealed partial class __CDesignerAnalyzer_EventProvider : __CDesignerAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and only read by Init, which can look the connection point
        /// up again after every reset.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one entry per subscribed handler across all four events. It is null until the
        /// first add and again after the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null doubles as the not-yet-initialised flag that each add checks before calling Init.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Needs m_ConnectionPointContainer to be set. FindConnectionPoint returns the point
        /// through its out parameter for the interface id built from the fixed byte array. Creating
        /// a new list here loses nothing, since Init only runs while m_ConnectionPoint is null, and
        /// in this class that happens only while the list is null too.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint ppCP = null;
            Guid riid = new Guid(new byte[] { 0xbb, 0xab, 0x62, 0xfc, 0xd8, 0x23, 0xfd, 0x4f, 0x93, 150, 0x2a, 0x51, 0x97, 0x49, 0x27, 0xc9 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (UCOMIConnectionPoint) ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// A duplicate handler is not merged. Adding the same delegate twice makes two sinks and
        /// two advisories, so it runs twice per event and needs two removes.
        /// </summary>
        public void add_BrowseInCodeDiffSize(__CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler value)
        {
            // A single lock per instance guards the shared list and connection point for all four
            // event pairs.
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CDesignerAnalyzer_SinkHelper element = new __CDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                // Advise runs before the handler is stored. If it throws, nothing is added to the
                // list. An event fired in between reaches a sink whose delegate is still null, and
                // that sink ignores it.
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                // The cookie is kept on the sink because Unadvise needs it at remove time.
                element.m_dwCookie = pdwCookie;
                element.m_BrowseInCodeDiffSizeDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes only the first sink whose handler equals value. A null or unknown value leaves
        /// everything unchanged.
        /// </summary>
        public void remove_BrowseInCodeDiffSize(__CDesignerAnalyzer_BrowseInCodeDiffSizeEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                // A null list, as before the first add or after the last remove, gives a count of
                // 0 and skips the search.
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    while (true)
                    {
                        __CDesignerAnalyzer_SinkHelper helper = (__CDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        // Sinks made for the other three events hold null in this slot and are
                        // passed over.
                        if (((helper.m_BrowseInCodeDiffSizeDelegate != null) && helper.m_BrowseInCodeDiffSizeDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count was taken before RemoveAt, so 1 means the list is now empty.
                            // For example, with three sinks and a match at index 1, count stays 3
                            // and the connection point is kept.
                            if (count <= 1)
                            {
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                        if (index >= count)
                        {
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_BrowseInCodeDiffSize, but the handler goes into the BrowseInCodeAsked
        /// slot of its own sink.
        /// </summary>
        public void add_BrowseInCodeAsked(__CDesignerAnalyzer_BrowseInCodeAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CDesignerAnalyzer_SinkHelper element = new __CDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_BrowseInCodeAskedDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Matches by Delegate.Equals, so an equal delegate built from the same method and target
        /// is also found.
        /// </summary>
        public void remove_BrowseInCodeAsked(__CDesignerAnalyzer_BrowseInCodeAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    while (true)
                    {
                        __CDesignerAnalyzer_SinkHelper helper = (__CDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_BrowseInCodeAskedDelegate != null) && helper.m_BrowseInCodeAskedDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        // index runs from 0 to count - 1. If nothing matches, the loop ends
                        // without any change.
                        index++;
                        if (index >= count)
                        {
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Each call adds a sink on the same connection point that the other three events use.
        /// </summary>
        public void add_OperationAsked(__CDesignerAnalyzer_OperationAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CDesignerAnalyzer_SinkHelper element = new __CDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_OperationAskedDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Unsubscribing one OperationAsked handler leaves sinks for the other events in place.
        /// </summary>
        public void remove_OperationAsked(__CDesignerAnalyzer_OperationAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    while (true)
                    {
                        __CDesignerAnalyzer_SinkHelper helper = (__CDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_OperationAskedDelegate != null) && helper.m_OperationAskedDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Clearing the point here is what makes the next add re-run Init
                                // instead of reusing the old point.
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                        if (index >= count)
                        {
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The handler lands in m_MenuPopupAskedDelegate. Its eight arguments are passed through by
        /// the sink unchanged.
        /// </summary>
        public void add_MenuPopupAsked(__CDesignerAnalyzer_MenuPopupAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __CDesignerAnalyzer_SinkHelper element = new __CDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_MenuPopupAskedDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Does nothing when no MenuPopupAsked sink holds an equal delegate.
        /// </summary>
        public void remove_MenuPopupAsked(__CDesignerAnalyzer_MenuPopupAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    while (true)
                    {
                        __CDesignerAnalyzer_SinkHelper helper = (__CDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_MenuPopupAskedDelegate != null) && helper.m_MenuPopupAskedDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index++;
                        if (index >= count)
                        {
                            break;
                        }
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Only stores the container. The cast throws InvalidCastException if the object does not
        /// expose UCOMIConnectionPointContainer, and no connection point is looked up until the
        /// first add.
        /// </summary>
        public __CDesignerAnalyzer_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        public void Dispose()
        {
            this.Finalize();
            // Once Finalize has run here, SuppressFinalize stops the garbage collector from
            // calling it again.
            GC.SuppressFinalize(this);
        }
    }
}
