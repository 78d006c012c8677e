// Stand-in for the 2K5 support library's keyboard hook (CyvaTor.CKeyboardEventsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CKeyboardEventsClass` in 022's KeyboardHook. There is no system
// keyboard here: it passes on the KeyDownEx and KeyUpEx that DraraRenStandIn.CKeyboardEvents.Type raises for the
// keys typed (see stubs/DraraRen).
using System.Runtime.InteropServices;
using CyvaTor;

namespace SuppLibrary2K5StandIn
{
    [Guid("7DC797D8-59F2-4A86-B49A-31613336D861"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CKeyboardEvents : _CKeyboardEvents, __CKeyboardEvents_Event
    {
        private readonly DraraRenStandIn.CKeyboardEvents keys = new DraraRenStandIn.CKeyboardEvents();

        public event __CKeyboardEvents_KeyDownEventHandler KeyDown;
        public event __CKeyboardEvents_KeyUpEventHandler KeyUp;
        public event __CKeyboardEvents_KeyDownExEventHandler KeyDownEx;
        public event __CKeyboardEvents_KeyUpExEventHandler KeyUpEx;

        public CKeyboardEvents()
        {
            keys.KeyDownEx += (ref short KeyCode, ref short Shift) => KeyDownEx?.Invoke(ref KeyCode, ref Shift);
            keys.KeyUpEx += (ref short KeyCode, ref short Shift) => KeyUpEx?.Invoke(ref KeyCode, ref Shift);
        }
    }
}
