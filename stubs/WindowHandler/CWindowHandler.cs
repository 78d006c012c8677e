// Stand-in for the window events COM component (GalbeVex2K3.CWindowHandlerClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CWindowHandler`. Init subscribes to the IDE's window events (DTE.Events.WindowEvents)
// and raises WindowActivated and WindowClosing with the IDE's own windows; Shutdown unsubscribes.
using System.Runtime.InteropServices;
using EnvDTE;
using GalbeVex2K3;

namespace WindowHandlerStandIn
{
    [Guid("95441573-01BF-4969-BB6F-39B5D334FCB5"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowHandler : _CWindowHandler, __CWindowHandler_Event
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
