namespace WelsaZo
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// The common part of the event providers of CytaTra and RenvaRel: each handler gets its own sink,
    /// advised on the connection point of the source interface with its own cookie. The connection
    /// point is looked up on the first add and released when the last handler is removed.
    /// </summary>
    internal abstract class ConnectionPointEventProvider : IDisposable
    {
        private readonly WeakReference m_wkConnectionPointContainer;
        private Guid m_iid;
        private IConnectionPoint m_ConnectionPoint;
        private List<KeyValuePair<Delegate, int>> m_aEventSinks;

        protected ConnectionPointEventProvider(object container, Guid iid)
        {
            m_wkConnectionPointContainer = new WeakReference((IConnectionPointContainer)container, false);
            m_iid = iid;
        }

        /// <summary>
        /// Advises sink and records its cookie under handler, so Unadvise(handler) finds it.
        /// </summary>
        protected void Advise(object sink, Delegate handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    ((IConnectionPointContainer)m_wkConnectionPointContainer.Target).FindConnectionPoint(ref m_iid, out m_ConnectionPoint);
                    m_aEventSinks = new List<KeyValuePair<Delegate, int>>();
                }
                int cookie;
                m_ConnectionPoint.Advise(sink, out cookie);
                m_aEventSinks.Add(new KeyValuePair<Delegate, int>(handler, cookie));
            }
        }

        /// <summary>
        /// Removes the first sink advised for an equal handler (delegates of other events never
        /// compare equal); without one nothing changes.
        /// </summary>
        protected void Unadvise(Delegate handler)
        {
            lock (this)
            {
                int i = m_aEventSinks == null ? -1 : m_aEventSinks.FindIndex(s => s.Key.Equals(handler));
                if (i < 0)
                {
                    return;
                }
                m_ConnectionPoint.Unadvise(m_aEventSinks[i].Value);
                m_aEventSinks.RemoveAt(i);
                if (m_aEventSinks.Count == 0)
                {
                    Release();
                }
            }
        }

        private void Release()
        {
            Marshal.ReleaseComObject(m_ConnectionPoint);
            m_ConnectionPoint = null;
            m_aEventSinks = null;
        }

        public void Dispose()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (var sink in m_aEventSinks)
                {
                    m_ConnectionPoint.Unadvise(sink.Value);
                }
                Release();
            }
        }
    }
}
