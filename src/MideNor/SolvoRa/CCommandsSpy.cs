namespace SolvoRa
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface of the commands spy (New CCommandsSpy): the default interface
    /// _CCommandsSpy joined with the events of __CCommandsSpy.
    /// </summary>
    [ComImport, Guid("FE466A17-331E-4898-A9C3-C7B95B391946"), CoClass(typeof(CCommandsSpyClass))]
    public interface CCommandsSpy : _CCommandsSpy, __CCommandsSpy_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CCommandsSpy; the runtime hands each
    /// subscription to __CCommandsSpy_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CCommandsSpy), typeof(__CCommandsSpy_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCommandsSpy_Event
    {
        event __CCommandsSpy_BeforeExecuteEventHandler BeforeExecute;
        event __CCommandsSpy_AfterExecuteEventHandler AfterExecute;
    }

    public partial class CCommandsSpyClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCommandsSpy_BeforeExecuteEventHandler BeforeExecute;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCommandsSpy_AfterExecuteEventHandler AfterExecute;
    }

    internal sealed partial class __CCommandsSpy_EventProvider
    {
        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (__CCommandsSpy_SinkHelper sink in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                }
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
