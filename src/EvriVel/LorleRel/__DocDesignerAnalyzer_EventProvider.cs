/*
 * Bridges seven COM events to managed handlers through a connection point, using one sink object
 * per subscribed handler. Construction only keeps the container; the first add triggers Init,
 * which looks up the connection point by a fixed interface id and starts an empty list of sinks.
 * Every add advises a fresh __DocDesignerAnalyzer_SinkHelper that carries the handler and its
 * cookie. Every remove unadvises and drops the first sink holding an equal handler. Emptying the
 * list resets the connection point and the list to null, so the cycle restarts with the next add.
 * All add and remove methods lock on the instance and share the one list.
 */
namespace LorleRel
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Threading;

    internal sealed partial class __DocDesignerAnalyzer_EventProvider : __DocDesignerAnalyzer_Event, IDisposable
    {
        /// <summary>
        /// Kept for the object's lifetime so that Init can run again after a full unsubscribe.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// A mixed list of sinks for all seven events, in order of subscription. Each sink has one
        /// delegate slot filled.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// While this is null, no sink is advised and the next add must run Init first.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// FindConnectionPoint hands back the point through ppCP. The interface id comes from the
        /// fixed byte array, which the Guid constructor takes as its 16 raw bytes.
        /// </summary>
        private void Init()
        {
            UCOMIConnectionPoint ppCP = null;
            Guid riid = new Guid(new byte[] { 0xf7, 170, 0x52, 0xae, 0xec, 210, 0x58, 0x40, 0x94, 0xb5, 0x1a, 150, 0x4e, 0x61, 0xeb, 30 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (UCOMIConnectionPoint) ppCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Each call creates its own sink, so two adds of one delegate give two advisories, and the
        /// handler then runs twice per ClearAll.
        /// </summary>
        public void add_ClearAll(__DocDesignerAnalyzer_ClearAllEventHandler value)
        {
            // Taking the same lock as every other add and remove keeps the list and the connection
            // point consistent while sinks are added or dropped.
            Monitor.Enter(this);
            try
            {
                // This is true on the first add, and again after the last remove has reset both
                // fields.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                // The connection point gets the sink before the handler is stored. If Advise
                // throws, the finally still releases the lock and the list stays as it was.
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_ClearAllDelegate = value;
                // Holding the sink in the list keeps it referenced until its remove runs.
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The search is linear over the shared list and compares with Delegate.Equals. A delegate
        /// equal to the one added is found, not only the same instance.
        /// </summary>
        public void remove_ClearAll(__DocDesignerAnalyzer_ClearAllEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                // The count is read once up front. The loop stops at the first match, so removing
                // from the list never shifts an index that is still to be read.
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    while (true)
                    {
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        // Only sinks made by add_ClearAll have this slot set. The null test skips
                        // the others before Equals is called.
                        if (((helper.m_ClearAllDelegate != null) && helper.m_ClearAllDelegate.Equals(value)))
                        {
                            // The sink is dropped from the list first and then unadvised with the
                            // cookie saved at add time.
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Example: a single ClearAll sink gives count 1, so after its removal
                            // both fields go null and the next add of any event calls Init again.
                            // With two sinks, count is 2 and both fields stay.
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
        /// Follows the same steps as add_ClearAll, with the handler stored in the ExpandAll slot.
        /// </summary>
        public void add_ExpandAll(__DocDesignerAnalyzer_ExpandAllEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_ExpandAllDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Does nothing when value matches no ExpandAll sink, including when no event has any
        /// subscriber.
        /// </summary>
        public void remove_ExpandAll(__DocDesignerAnalyzer_ExpandAllEventHandler value)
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
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_ExpandAllDelegate != null) && helper.m_ExpandAllDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            // The saved cookie tells the connection point which of several advised
                            // sinks to release.
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        // index runs from 0 through count - 1. For example, with count 2 and no
                        // match, index reaches 2 and the loop ends.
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
        /// The CollapseAll handler gets its own sink, even if the same object already listens to
        /// other events.
        /// </summary>
        public void add_CollapseAll(__DocDesignerAnalyzer_CollapseAllEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                // The 0 is overwritten by Advise through the out parameter.
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_CollapseAllDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Removes at most one CollapseAll sink per call.
        /// </summary>
        public void remove_CollapseAll(__DocDesignerAnalyzer_CollapseAllEventHandler value)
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
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_CollapseAllDelegate != null) && helper.m_CollapseAllDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count <= 1)
                            {
                                // Nulling the point here lets the next add re-run Init instead of
                                // advising on the old point.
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
        /// Same pattern as the other adds; the handler lands in m_RefreshDelegate.
        /// </summary>
        public void add_Refresh(__DocDesignerAnalyzer_RefreshEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_RefreshDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void remove_Refresh(__DocDesignerAnalyzer_RefreshEventHandler value)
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
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        // Delegate.Equals compares target and method, so a new delegate built from
                        // the same method and object still matches.
                        if (((helper.m_RefreshDelegate != null) && helper.m_RefreshDelegate.Equals(value)))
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
        /// Registers one more sink on the same connection point that all other events of this
        /// provider use.
        /// </summary>
        public void add_NewFindDA(__DocDesignerAnalyzer_NewFindDAEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_NewFindDADelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void remove_NewFindDA(__DocDesignerAnalyzer_NewFindDAEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                // A null list yields 0, so removing before any add does nothing.
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                int index = 0;
                if (0 < count)
                {
                    while (true)
                    {
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_NewFindDADelegate != null) && helper.m_NewFindDADelegate.Equals(value)))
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
        /// The stored handler takes its argument by ref, so changes it makes flow back through the
        /// sink to the caller.
        /// </summary>
        public void add_FindSelectInCode(__DocDesignerAnalyzer_FindSelectInCodeEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_FindSelectInCodeDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// The lock is released in finally even if Unadvise throws.
        /// </summary>
        public void remove_FindSelectInCode(__DocDesignerAnalyzer_FindSelectInCodeEventHandler value)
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
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_FindSelectInCodeDelegate != null) && helper.m_FindSelectInCodeDelegate.Equals(value)))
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
        /// Last of the seven pairs. Its handler receives six ref parameters through the sink.
        /// </summary>
        public void add_FindMenuPopupAsked(__DocDesignerAnalyzer_FindMenuPopupAskedEventHandler value)
        {
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                __DocDesignerAnalyzer_SinkHelper element = new __DocDesignerAnalyzer_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(element, out pdwCookie);
                element.m_dwCookie = pdwCookie;
                element.m_FindMenuPopupAskedDelegate = value;
                this.m_aEventSinkHelpers.Add(element);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Leaves sinks holding other events untouched, and empties the fields only when this was
        /// the last sink of any kind.
        /// </summary>
        public void remove_FindMenuPopupAsked(__DocDesignerAnalyzer_FindMenuPopupAskedEventHandler value)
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
                        __DocDesignerAnalyzer_SinkHelper helper = (__DocDesignerAnalyzer_SinkHelper) this.m_aEventSinkHelpers[index];
                        if (((helper.m_FindMenuPopupAskedDelegate != null) && helper.m_FindMenuPopupAskedDelegate.Equals(value)))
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
        /// expose UCOMIConnectionPointContainer, and the lookup waits for the first add.
        /// </summary>
        public __DocDesignerAnalyzer_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        public void Dispose()
        {
            this.Finalize();
            // After Finalize has run here, this keeps the garbage collector from calling it a
            // second time.
            GC.SuppressFinalize(this);
        }
    }
}
