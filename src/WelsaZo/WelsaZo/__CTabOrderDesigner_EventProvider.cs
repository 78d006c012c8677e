/*
 * Bridges a COM connection point to .NET delegates for three events: SelectControl, ReloadControls
 * and ApplyOrder. All three share one connection point, which Init finds on the first add of any
 * event, and one list of sink helpers. Each add creates a new helper, advises it, stores its
 * cookie and sets only the delegate field for its own event. Each remove finds a helper by that
 * event's delegate and unadvises it. If that helper was the only one left, the remove also
 * releases the shared connection point, so a later add calls Init again.
 */
namespace WelsaZo
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices.ComTypes;

    internal sealed partial class __CTabOrderDesigner_EventProvider : __CTabOrderDesigner_Event, IDisposable
    {
        /// <summary>
        /// Weak, so the provider does not keep the COM source alive; Init reads it each time the
        /// connection point is rebuilt.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Shared by all three events; null before the first add and after the last helper of any
        /// kind is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not connected; every add checks this to decide whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            {
var connectionPoint =                 default(IConnectionPoint);
                Guid tmpguid; tmpguid = default(System.Guid); byte[] guidBytes = new byte[16]; guidBytes[0] = 232; guidBytes[1] = 232; guidBytes[2] = 113; guidBytes[3] = 8; guidBytes[4] = 36; guidBytes[5] = 80; guidBytes[6] = 52; guidBytes[7] = 64; guidBytes[8] = 154; guidBytes[9] = 203; guidBytes[10] = 87; guidBytes[11] = 50; guidBytes[12] = 78; guidBytes[13] = 8; guidBytes[14] = 27; guidBytes[15] = 8; tmpguid = new System.Guid(guidBytes);
                ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref tmpguid, out connectionPoint);
                m_ConnectionPoint = connectionPoint;
            }

            // Starts an empty helper list to go with the newly found connection point.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void add_SelectControl(__CTabOrderDesigner_SelectControlEventHandler a)
        {
            __CTabOrderDesigner_SinkHelper tmpSinkHelper = default(__CTabOrderDesigner_SinkHelper);
var cookie =             default(int);

            // Holding the lock across Init, Advise and Add keeps the list and connection point
            // consistent with adds and removes for the other two events.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                tmpSinkHelper = new __CTabOrderDesigner_SinkHelper();
                cookie = 0;
                // The cookie from Advise identifies this one subscription; remove passes it to
                // Unadvise.
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                // Only this field is set, so remove_SelectControl can tell this helper apart from
                // helpers for the other events, whose SelectControl field stays null.
                tmpSinkHelper.m_SelectControlDelegate = a;

                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        public void remove_SelectControl(__CTabOrderDesigner_SelectControlEventHandler a)
        {
            int eventSinkCount = default(int), i = default(int);
            __CTabOrderDesigner_SinkHelper tmpSinkHelper = default(__CTabOrderDesigner_SinkHelper);

            lock (this)
            {
                // Null when nothing is advised, so removing a handler that was never added does
                // nothing.
                if (m_aEventSinkHelpers != null)
                {
                    eventSinkCount = m_aEventSinkHelpers.Count;
                    for (i = 0; i < eventSinkCount; i++)
                    {
                        tmpSinkHelper = ((__CTabOrderDesigner_SinkHelper)(m_aEventSinkHelpers[i]));
                        // Helpers for other events fail the null check and are skipped. Equals
                        // compares delegates by value, so a different delegate instance with the
                        // same target and method also matches.
                        if (tmpSinkHelper.m_SelectControlDelegate != null && ((tmpSinkHelper.m_SelectControlDelegate.Equals(a))))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // The count includes helpers of all events. With one SelectControl and
                            // one ApplyOrder helper, removing the first gives 2 > 1, so the shared
                            // connection point is kept.
                            if (eventSinkCount > 1)
                            {
                                break;
                            }

                            // Reached only when the removed helper was the last of any kind.
                            // Releasing and nulling both fields makes the next add run Init.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        public void add_ReloadControls(__CTabOrderDesigner_ReloadControlsEventHandler a)
        {
            __CTabOrderDesigner_SinkHelper tmpSinkHelper = default(__CTabOrderDesigner_SinkHelper);
var cookie =             default(int);

            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Same pattern as add_SelectControl, but the new helper carries only the
                // ReloadControls delegate.
                tmpSinkHelper = new __CTabOrderDesigner_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ReloadControlsDelegate = a;

                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        public void remove_ReloadControls(__CTabOrderDesigner_ReloadControlsEventHandler a)
        {
            int eventSinkCount = default(int), i = default(int);
            __CTabOrderDesigner_SinkHelper tmpSinkHelper = default(__CTabOrderDesigner_SinkHelper);

            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    eventSinkCount = m_aEventSinkHelpers.Count;
                    for (i = 0; i < eventSinkCount; i++)
                    {
                        tmpSinkHelper = ((__CTabOrderDesigner_SinkHelper)(m_aEventSinkHelpers[i]));
                        // Only ReloadControls helpers can match; the first match is removed and
                        // the loop stops.
                        if (tmpSinkHelper.m_ReloadControlsDelegate != null && ((tmpSinkHelper.m_ReloadControlsDelegate.Equals(a))))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (eventSinkCount > 1)
                            {
                                break;
                            }

                            // Release happens only when this helper was the last one left across
                            // all three events.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
        }

        public void add_ApplyOrder(__CTabOrderDesigner_ApplyOrderEventHandler a)
        {
            __CTabOrderDesigner_SinkHelper tmpSinkHelper = default(__CTabOrderDesigner_SinkHelper);
var cookie =             default(int);

            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Each handler gets a separate helper and cookie, even when the same delegate is
                // added twice; each remove call then takes out one of them.
                tmpSinkHelper = new __CTabOrderDesigner_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ApplyOrderDelegate = a;

                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        public void remove_ApplyOrder(__CTabOrderDesigner_ApplyOrderEventHandler a)
        {
            int eventSinkCount = default(int), i = default(int);
            __CTabOrderDesigner_SinkHelper tmpSinkHelper = default(__CTabOrderDesigner_SinkHelper);

            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    eventSinkCount = m_aEventSinkHelpers.Count;
                    for (i = 0; i < eventSinkCount; i++)
                    {
                        tmpSinkHelper = ((__CTabOrderDesigner_SinkHelper)(m_aEventSinkHelpers[i]));
                        if (tmpSinkHelper.m_ApplyOrderDelegate != null && ((tmpSinkHelper.m_ApplyOrderDelegate.Equals(a))))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // As with the other events, the count taken before RemoveAt decides
                            // whether the shared connection point survives.
                            if (eventSinkCount > 1)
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

        public __CTabOrderDesigner_EventProvider(object objConnectionPointContainer)
        {
            // Throws InvalidCastException if the argument is not an IConnectionPointContainer.
            m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)objConnectionPointContainer, false);
        }

        public void Dispose()
        {
            // Runs the type's non-public Finalize through reflection so its cleanup happens now;
            // SuppressFinalize then stops the GC from running it a second time.
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
