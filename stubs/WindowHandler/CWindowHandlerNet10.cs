// Stand-in for CodeSMART 10's window events COM component (EvveTia.CWindowHandlerClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CWindowHandler` in 047. Init subscribes to the IDE's window events
// (DTE.Events.WindowEvents) and raises WindowActivated and WindowClosing with the IDE's own windows; Shutdown
// unsubscribes.
using System.Runtime.InteropServices;
using EnvDTE;
using EvveTia;

namespace WindowHandlerStandIn
{
    [Guid("6B3BC71F-516A-46A3-A071-91F8878E1B06"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowHandlerNet10 : _CWindowHandler, __CWindowHandler_Event
    {
        private WindowEvents windowEvents;

        public event __CWindowHandler_WindowActivatedEventHandler WindowActivated;
        public event __CWindowHandler_WindowClosingEventHandler WindowClosing;

        public void Init(ref EnvDTE80.DTE2 DTEObject)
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
