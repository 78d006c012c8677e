// Stand-in for the support library's keyboard hook (DraraRen.CKeyboardEventsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CKeyboardEventsClass` in 049's KeyboardHook. There is no system
// keyboard here: Type raises KeyDownEx and KeyUpEx on every live hook for each key of a text, as the hook would
// for keys typed in the IDE (virtual key codes; Shift flag 1 for capitals and shifted signs).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using DraraRen;

namespace DraraRenStandIn
{
    [Guid("3EEBE475-2F68-418E-B261-698DDDC7479E"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CKeyboardEvents : _CKeyboardEvents, __CKeyboardEvents_Event
    {
        private static readonly List<WeakReference> hooks = new List<WeakReference>();

        public event __CKeyboardEvents_KeyDownEventHandler KeyDown;
        public event __CKeyboardEvents_KeyUpEventHandler KeyUp;
        public event __CKeyboardEvents_KeyDownExEventHandler KeyDownEx;
        public event __CKeyboardEvents_KeyUpExEventHandler KeyUpEx;

        public CKeyboardEvents()
        {
            lock (hooks)
                hooks.Add(new WeakReference(this));
        }

        /// <summary>Shift+Tab, which has no character: the editor takes nothing for it.</summary>
        public const char ShiftTab = '\u21E4';

        /// <summary>Raises the key events of each character of the text on the live hooks ("\n" is Enter, ShiftTab
        /// Shift+Tab), the editor taking the character (typeIntoEditor) between the key's down and up, as it does in the
        /// IDE, unless a hook consumed the key (set its code to 0).</summary>
        public static void Type(string text, Action<string> typeIntoEditor)
        {
            foreach (char c in text)
            {
                short shift = (short)(char.IsUpper(c) || ")!@#$%^&*(_+{}|:\"<>?~".IndexOf(c) >= 0 || c == ShiftTab ? 1 : 0);
                short key = KeyCode(c);
                List<CKeyboardEvents> live;
                lock (hooks)
                    live = hooks.ConvertAll(h => h.Target as CKeyboardEvents).FindAll(h => h != null);
                bool consumed = false;
                foreach (var hook in live)
                {
                    short k = key, s = shift;
                    hook.KeyDownEx?.Invoke(ref k, ref s);
                    consumed |= k == 0;
                }
                if (!consumed && c != ShiftTab)
                    typeIntoEditor(c.ToString());
                foreach (var hook in live)
                {
                    short k = key, s = shift;
                    hook.KeyUpEx?.Invoke(ref k, ref s);
                }
            }
        }

        // The virtual key code of a character on a US keyboard.
        private static short KeyCode(char c)
        {
            if (char.IsLetter(c)) return (short)char.ToUpperInvariant(c);
            if (char.IsDigit(c)) return (short)c;
            int i = ")!@#$%^&*(".IndexOf(c);
            if (i >= 0) return (short)('0' + i);
            switch (c)
            {
                case '\n': return 13;
                case ' ': return 32;
                case '\b': return 8;
                case '\t': case ShiftTab: return 9;
                case ';': case ':': return 0xBA;
                case '=': case '+': return 0xBB;
                case ',': case '<': return 0xBC;
                case '-': case '_': return 0xBD;
                case '.': case '>': return 0xBE;
                case '/': case '?': return 0xBF;
                case '`': case '~': return 0xC0;
                case '[': case '{': return 0xDB;
                case '\\': case '|': return 0xDC;
                case ']': case '}': return 0xDD;
                default: return 0xDE; // ' and "
            }
        }
    }
}
