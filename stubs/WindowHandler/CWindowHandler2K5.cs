// Stand-in for the window events COM component (PelvoRio.CWindowHandlerClass, the 2K5 edition's), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CWindowHandler`. Init subscribes to the IDE's window events (DTE.Events.WindowEvents)
// and raises WindowActivated and WindowClosing with the IDE's own windows; Shutdown unsubscribes.
using System.Runtime.InteropServices;
using EnvDTE;
using PelvoRio;

namespace WindowHandlerStandIn
{
    [Guid("0C606BD8-9E26-4E4A-A042-23870FA32E75"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowHandler2K5 : _CWindowHandler, __CWindowHandler_Event
    {
        private WindowEvents windowEvents;

        public event __CWindowHandler_WindowActivatedEventHandler WindowActivated;
        public event __CWindowHandler_WindowClosingEventHandler WindowClosing;

        public void Init(ref DTE DTEObject)
        {
            Shutdown();
            // The IDE raises its events only while the events object is held.
            windowEvents = DTEObject.Events.get_WindowEvents(null);
            windowEvents.WindowActivated += OnWindowActivated;
            windowEvents.WindowClosing += OnWindowClosing;
        }

        public void Shutdown()
        {
            if (windowEvents == null)
                return;
            windowEvents.WindowActivated -= OnWindowActivated;
            windowEvents.WindowClosing -= OnWindowClosing;
            windowEvents = null;
        }

        private void OnWindowActivated(Window GotFocus, Window LostFocus)
        {
            WindowActivated?.Invoke(GotFocus, LostFocus);
        }

        private void OnWindowClosing(Window Window)
        {
            WindowClosing?.Invoke(Window);
        }
    }
}
