using System;
using System.Collections.Generic;
using System.Runtime.InteropServices.ComTypes;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The window events of the window handler (007) that the add-ins handle: a handler added through
    /// the event interface is advised on the source's connection point and gets that event only.
    /// </summary>
    public class EvveTiaTests
    {
        [Fact]
        public void WindowEventsReachTheirOwnHandlersUntilRemoved()
        {
            var source = new ConnectionPointSource();
            var events = (EvveTia.__CWindowHandler_Event)ConnectionPointSource.Provider(typeof(EvveTia.CWindowHandlerClass), "EvveTia.__CWindowHandler_EventProvider", source);
            int activated = 0, closed = 0;
            EvveTia.__CWindowHandler_WindowActivatedEventHandler onActivated = (gotFocus, lostFocus) => activated++;
            events.WindowActivated += onActivated;
            events.WindowClosing += w => closed++;
            Assert.Equal(typeof(EvveTia.__CWindowHandler).GUID, source.Asked);

            foreach (EvveTia.__CWindowHandler sink in source.Sinks.Values)
                sink.WindowActivated(null, null);
            Assert.Equal(1, activated);
            Assert.Equal(0, closed);

            // Removing one handler unadvises its sink alone; the other stays connected.
            events.WindowActivated -= onActivated;
            Assert.Single(source.Sinks);
            foreach (EvveTia.__CWindowHandler sink in source.Sinks.Values)
            {
                sink.WindowActivated(null, null);
                sink.WindowClosing(null);
            }
            Assert.Equal(1, activated);
            Assert.Equal(1, closed);
        }
    }

    /// <summary>
    /// An event source as the runtime hands it to an event provider: a connection point container
    /// whose one connection point keeps the advised sinks by cookie.
    /// </summary>
    internal sealed class ConnectionPointSource : IConnectionPointContainer, IConnectionPoint, System.Runtime.InteropServices.UCOMIConnectionPointContainer, System.Runtime.InteropServices.UCOMIConnectionPoint
    {
        public readonly Dictionary<int, object> Sinks = new Dictionary<int, object>();
        public Guid Asked;
        private int m_NextCookie = 1;

        /// <summary>Creates the (internal) event provider of the assembly that holds the coclass.</summary>
        public static object Provider(Type coclass, string providerName, ConnectionPointSource source)
        {
            return Activator.CreateInstance(coclass.Assembly.GetType(providerName, true), source);
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) { Asked = riid; ppCP = this; }
        public void Advise(object pUnkSink, out int pdwCookie) { pdwCookie = m_NextCookie++; Sinks.Add(pdwCookie, pUnkSink); }
        public void Unadvise(int dwCookie) { Assert.True(Sinks.Remove(dwCookie)); }
        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
        public void GetConnectionInterface(out Guid pIID) { throw new NotImplementedException(); }
        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
        public void EnumConnections(out IEnumConnections ppEnum) { throw new NotImplementedException(); }

        void System.Runtime.InteropServices.UCOMIConnectionPointContainer.FindConnectionPoint(ref Guid riid, out System.Runtime.InteropServices.UCOMIConnectionPoint ppCP) { Asked = riid; ppCP = this; }
        void System.Runtime.InteropServices.UCOMIConnectionPointContainer.EnumConnectionPoints(out System.Runtime.InteropServices.UCOMIEnumConnectionPoints ppEnum) { throw new NotImplementedException(); }
        void System.Runtime.InteropServices.UCOMIConnectionPoint.GetConnectionPointContainer(out System.Runtime.InteropServices.UCOMIConnectionPointContainer ppCPC) { throw new NotImplementedException(); }
        void System.Runtime.InteropServices.UCOMIConnectionPoint.EnumConnections(out System.Runtime.InteropServices.UCOMIEnumConnections ppEnum) { throw new NotImplementedException(); }
    }
}
