// Stand-in for the VS 2003 support library's keyboard hook (SolvaRen.CKeyboardEventsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CKeyboardEvents` in 016's KeyboardHook. There is no system keyboard
// here: it hands on CodeSMART 10's hook stand-in (stubs/DraraRen/CKeyboardEvents.cs), whose Type raises KeyDownEx and
// KeyUpEx for each key of a text typed into the editor.
using System.Runtime.InteropServices;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("600951B7-A843-498D-9D11-851BBE934DFC"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CKeyboardEvents2K3 : _CKeyboardEvents, __CKeyboardEvents_Event
    {
        private readonly DraraRenStandIn.CKeyboardEvents keys = new DraraRenStandIn.CKeyboardEvents();

        public event __CKeyboardEvents_KeyDownExEventHandler KeyDownEx;
        public event __CKeyboardEvents_KeyUpExEventHandler KeyUpEx;

        public CKeyboardEvents2K3()
        {
            keys.KeyDownEx += (ref short KeyCode, ref short Shift) => KeyDownEx?.Invoke(ref KeyCode, ref Shift);
            keys.KeyUpEx += (ref short KeyCode, ref short Shift) => KeyUpEx?.Invoke(ref KeyCode, ref Shift);
        }
    }
}
