using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The keyboard hook events of the support library (006): a handler of KeyDownEx can change the
    /// key code and shift state it is given, and the source sees the change (a handler consumes a key
    /// by setting its code to 0).
    /// </summary>
    public class DraraRenTests
    {
        [Fact]
        public void KeyDownExHandlerChangesReachTheSource()
        {
            var source = new ConnectionPointSource();
            var events = (DraraRen.__CKeyboardEvents_Event)ConnectionPointSource.Provider(typeof(DraraRen.CKeyboardEventsClass), "DraraRen.__CKeyboardEvents_EventProvider", source);
            events.KeyDownEx += (ref short keyCode, ref short shift) => { if (keyCode == 13 && shift == 2) { keyCode = 0; shift = 0; } };
            Assert.Equal(typeof(DraraRen.__CKeyboardEvents).GUID, source.Asked);

            short code = 13, state = 2;
            foreach (DraraRen.__CKeyboardEvents sink in source.Sinks.Values)
                sink.KeyDownEx(ref code, ref state);
            Assert.Equal(0, code);
            Assert.Equal(0, state);

            // KeyDown (the int form) has no handler here, so its values come back unchanged.
            int key = 13;
            state = 2;
            foreach (DraraRen.__CKeyboardEvents sink in source.Sinks.Values)
                sink.KeyDown(ref key, ref state);
            Assert.Equal(13, key);
            Assert.Equal(2, state);
        }
    }
}
