// Stand-in for the VS 2003 support library's keyboard hook (SolvaRen.CKeyboardEventsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CKeyboardEvents` in 016's KeyboardHook. There is no system keyboard
// here, so no key reaches the hook: KeyDownEx and KeyUpEx are never raised.
using System.Runtime.InteropServices;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("600951B7-A843-498D-9D11-851BBE934DFC"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CKeyboardEvents2K3 : _CKeyboardEvents, __CKeyboardEvents_Event
    {
#pragma warning disable CS0067
        public event __CKeyboardEvents_KeyDownExEventHandler KeyDownEx;
        public event __CKeyboardEvents_KeyUpExEventHandler KeyUpEx;
#pragma warning restore CS0067
    }
}
