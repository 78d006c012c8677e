// Stand-in for the window events COM component of CodeSMART 2008 for VS 2005/2008 (PelvoRio.CWindowHandlerClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for `new CWindowHandlerClass()` in 077. It is the VS 2003
// edition's component (CWindowHandler.cs) under the 2K5 interface: Init subscribes to the IDE's window events and
// raises WindowActivated and WindowClosing with the IDE's own windows; Shutdown unsubscribes.
using System.Runtime.InteropServices;
using EnvDTE;
using PelvoRio;

namespace WindowHandlerStandIn
{
    [Guid("0C606BD8-9E26-4E4A-A042-23870FA32E75"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowHandler2K5 : _CWindowHandler, __CWindowHandler_Event
    {
        private readonly CWindowHandler handler = new CWindowHandler();

        public event __CWindowHandler_WindowActivatedEventHandler WindowActivated;
        public event __CWindowHandler_WindowClosingEventHandler WindowClosing;

        public CWindowHandler2K5()
        {
            handler.WindowActivated += (GotFocus, LostFocus) => WindowActivated?.Invoke(GotFocus, LostFocus);
            handler.WindowClosing += Window => WindowClosing?.Invoke(Window);
        }

        public void Init(ref DTE DTEObject) => handler.Init(ref DTEObject);
        public void Shutdown() => handler.Shutdown();
    }
}
