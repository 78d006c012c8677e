/*
 * Bridges a COM connection point to .NET delegates for the ChangeCaption event. The connection
 * point is looked up on the first add. Each added handler gets its own sink helper, which is
 * registered with Advise, and the helper keeps its cookie so a later remove can Unadvise it.
 * Removing the last helper releases the connection point and drops the list, so the next add
 * starts over with Init.
 */
namespace WelsaZo
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices.ComTypes;

    internal sealed partial class __CHotKeySupp_EventProvider : __CHotKeySupp_Event, IDisposable
    {
        /// <summary>
        /// Held weakly, so this provider does not keep the COM source object alive.
        /// </summary>
        private WeakReference m_wkConnectionPointContainer;
        /// <summary>
        /// Sink helpers currently advised, one per added handler; null before Init and again after
        /// the last one is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        private void Init()
        {
            {
var connectionPoint =                 default(IConnectionPoint);
                // The event interface ID that FindConnectionPoint looks up, built from a fixed
                // 16-byte array.
                Guid tmpguid; tmpguid = default(System.Guid); byte[] guidBytes = new byte[16]; guidBytes[0] = 207; guidBytes[1] = 12; guidBytes[2] = 82; guidBytes[3] = 118; guidBytes[4] = 18; guidBytes[5] = 31; guidBytes[6] = 107; guidBytes[7] = 68; guidBytes[8] = 145; guidBytes[9] = 2; guidBytes[10] = 194; guidBytes[11] = 252; guidBytes[12] = 38; guidBytes[13] = 112; guidBytes[14] = 73; guidBytes[15] = 225; tmpguid = new System.Guid(guidBytes);
                ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(m_wkConnectionPointContainer.Target)).FindConnectionPoint(ref tmpguid, out connectionPoint);
                m_ConnectionPoint = connectionPoint;
            }

            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public void add_ChangeCaption(__CHotKeySupp_ChangeCaptionEventHandler a)
        {
            __CHotKeySupp_SinkHelper tmpSinkHelper = default(__CHotKeySupp_SinkHelper);
var cookie =             default(int);

            // Init, Advise and the list update share one lock, so concurrent adds or removes never
            // see a connection point without its list.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                tmpSinkHelper = new __CHotKeySupp_SinkHelper();
                cookie = 0;
                // Advise returns a cookie that Unadvise needs later, so it is stored on the helper
                // before the helper is listed.
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_ChangeCaptionDelegate = a;

                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
        }

        public void remove_ChangeCaption(__CHotKeySupp_ChangeCaptionEventHandler a)
        {
            int eventSinkCount = default(int), i = default(int);
            __CHotKeySupp_SinkHelper tmpSinkHelper = default(__CHotKeySupp_SinkHelper);

            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    eventSinkCount = m_aEventSinkHelpers.Count;
                    // Only the first helper whose delegate equals a is removed. The loop breaks
                    // right after RemoveAt, so the shifted indices are never read.
                    for (i = 0; i < eventSinkCount; i++)
                    {
                        tmpSinkHelper = ((__CHotKeySupp_SinkHelper)(m_aEventSinkHelpers[i]));
                        if (tmpSinkHelper.m_ChangeCaptionDelegate != null && ((tmpSinkHelper.m_ChangeCaptionDelegate.Equals(a))))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // eventSinkCount is the count before removal. With 2 helpers, one
                            // remains and the connection stays; with 1, the list is now empty and
                            // everything is released.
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

        public __CHotKeySupp_EventProvider(object objConnectionPointContainer)
        {
            // The cast throws InvalidCastException when the object lacks
            // IConnectionPointContainer; false means the reference is not tracked past
            // finalization.
            m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)objConnectionPointContainer, false);
        }

        public void Dispose()
        {
            // Runs the type's non-public Finalize through reflection so its cleanup happens now,
            // then SuppressFinalize keeps the GC from running it again.
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
