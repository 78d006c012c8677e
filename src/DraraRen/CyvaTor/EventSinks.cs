/*
 * Declares two dispatch event interfaces that a COM source fires (one for code-window messages,
 * one for keystrokes), the delegates that managed handlers supply, and the sink classes that
 * receive the calls. Each sink implements one event interface and holds one delegate per event. It
 * forwards each incoming call to that delegate, passing by-reference arguments straight through so
 * a handler's writes reach the firing object. A sink also keeps the cookie that identifies its
 * connection. Each event provider's Finalize walks its sinks, unadvises each by that cookie and
 * then releases the connection point.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    // The outgoing interfaces of this edition's CCodeWndHandler and CKeyboardEvents (their IIDs are
    // the ones __CCodeWndHandler_EventProvider and __CKeyboardEvents_EventProvider ask the
    // connection point for), the delegates the providers take, and the sinks they advise; the
    // members are those DraraRen declares for the same library.

    [ComImport, Guid("6BD31E4B-965B-4AFE-9531-C8DC0826C8E6"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CCodeWndHandler
    {
        /// <summary>
        /// Same as CodeWindowMessage plus msghkHwnd; both trailing arguments are by reference, so a
        /// handler can change lplRetVal and msghkHwnd and the firing object sees the new values
        /// after the call.
        /// </summary>
        [DispId(1), PreserveSig]
        void CodeWindowMessageEx([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal, [In, Out] ref int msghkHwnd);
        [DispId(2), PreserveSig]
        void CodeWindowMessage([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal);
    }

    [ComImport, Guid("E0528D3B-C66F-4BFB-8D89-34DCE82C3790"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CKeyboardEvents
    {
        /// <summary>
        /// KeyCode is an int here and a short in the Ex events; Shift is by reference in all four,
        /// so a handler may alter either value and the source reads it back after the call.
        /// </summary>
        [DispId(1), PreserveSig]
        void KeyDown([In, Out] ref int KeyCode, [In, Out] ref short Shift);
        [DispId(2), PreserveSig]
        void KeyUp([In, Out] ref int KeyCode, [In, Out] ref short Shift);
        [DispId(3), PreserveSig]
        void KeyDownEx([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        [DispId(4), PreserveSig]
        void KeyUpEx([In, Out] ref short KeyCode, [In, Out] ref short Shift);
    }

    /// <summary>
    /// Parent arrives as a plain IDispatch object rather than a typed interface, so a handler has
    /// to cast it to the element type it expects.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeEngine_ElementRemovedEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object Parent, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement Element);
    [ComVisible(false)]
    public delegate void __CCodeWndHandler_CodeWindowMessageExEventHandler([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal, [In, Out] ref int msghkHwnd);
    [ComVisible(false)]
    public delegate void __CCodeWndHandler_CodeWindowMessageEventHandler([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal);
    [ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyDownEventHandler([In, Out] ref int KeyCode, [In, Out] ref short Shift);
    [ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyUpEventHandler([In, Out] ref int KeyCode, [In, Out] ref short Shift);
    [ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyDownExEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);
    [ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyUpExEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);
    /// <summary>
    /// Receives KeyDown, KeyUp and their Ex forms and forwards each to the matching delegate field;
    /// a field left null makes that event a no-op for this sink.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CKeyboardEvents_SinkHelper : CyvaTor.__CKeyboardEvents
    {
        public CyvaTor.__CKeyboardEvents_KeyDownEventHandler m_KeyDownDelegate = ((CyvaTor.__CKeyboardEvents_KeyDownEventHandler)(null));
        public CyvaTor.__CKeyboardEvents_KeyUpEventHandler m_KeyUpDelegate = ((CyvaTor.__CKeyboardEvents_KeyUpEventHandler)(null));
        public CyvaTor.__CKeyboardEvents_KeyDownExEventHandler m_KeyDownExDelegate = ((CyvaTor.__CKeyboardEvents_KeyDownExEventHandler)(null));
        public CyvaTor.__CKeyboardEvents_KeyUpExEventHandler m_KeyUpExDelegate = ((CyvaTor.__CKeyboardEvents_KeyUpExEventHandler)(null));
        /// <summary>
        /// Cookie that Unadvise takes in the provider's Finalize, so it has to hold the value
        /// Advise returned for this sink; it is 0 until then.
        /// </summary>
        public int m_dwCookie = 0;
        public void KeyDown(ref int @a, ref System.Int16 @b)
        {
            // With no handler the call returns at once, and the by-reference KeyCode and Shift go
            // back to the source unchanged.
            if ((this.m_KeyDownDelegate != null))
            {
                // a and b are passed on by reference, so whatever the handler writes into them is
                // what the COM caller receives.
                this.m_KeyDownDelegate(ref @a, ref @b);
                return;
            }
        }
        public void KeyUp(ref int @a, ref System.Int16 @b)
        {
            if ((this.m_KeyUpDelegate != null))
            {
                this.m_KeyUpDelegate(ref @a, ref @b);
                return;
            }
        }
        public void KeyDownEx(ref System.Int16 @a, ref System.Int16 @b)
        {
            if ((this.m_KeyDownExDelegate != null))
            {
                this.m_KeyDownExDelegate(ref @a, ref @b);
                return;
            }
        }
        public void KeyUpEx(ref System.Int16 @a, ref System.Int16 @b)
        {
            if ((this.m_KeyUpExDelegate != null))
            {
                this.m_KeyUpExDelegate(ref @a, ref @b);
                return;
            }
        }
        /// <summary>
        /// Internal, so only this assembly creates sinks; every delegate starts null and the cookie
        /// 0, so a new sink ignores every event until a delegate is set.
        /// </summary>
        internal __CKeyboardEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_KeyDownDelegate = null;
            this.m_KeyUpDelegate = null;
            this.m_KeyDownExDelegate = null;
            this.m_KeyUpExDelegate = null;
        }
    }
    /// <summary>
    /// Forwards the two code-window message events; each has its own delegate, so a handler set for
    /// CodeWindowMessage does not see CodeWindowMessageEx calls and the reverse.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __CCodeWndHandler_SinkHelper : CyvaTor.__CCodeWndHandler
    {
        public CyvaTor.__CCodeWndHandler_CodeWindowMessageExEventHandler m_CodeWindowMessageExDelegate = ((CyvaTor.__CCodeWndHandler_CodeWindowMessageExEventHandler)(null));
        public CyvaTor.__CCodeWndHandler_CodeWindowMessageEventHandler m_CodeWindowMessageDelegate = ((CyvaTor.__CCodeWndHandler_CodeWindowMessageEventHandler)(null));
        public int m_dwCookie = 0;
        public void CodeWindowMessageEx(int @a, int @b, int @c, ref int @d, ref int @e)
        {
            if ((this.m_CodeWindowMessageExDelegate != null))
            {
                this.m_CodeWindowMessageExDelegate(@a, @b, @c, ref @d, ref @e);
                return;
            }
        }
        public void CodeWindowMessage(int @a, int @b, int @c, ref int @d)
        {
            if ((this.m_CodeWindowMessageDelegate != null))
            {
                this.m_CodeWindowMessageDelegate(@a, @b, @c, ref @d);
                return;
            }
        }
        internal __CCodeWndHandler_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_CodeWindowMessageExDelegate = null;
            this.m_CodeWindowMessageDelegate = null;
        }
    }
    /// <summary>
    /// Forwards the code engine's element added, changed and removed events and its document
    /// refreshed event, one delegate each, with the same null-means-ignore rule as the other sinks.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __CCodeEngine_SinkHelper : CyvaTor.__CCodeEngine
    {
        public CyvaTor.__CCodeEngine_ElementAddedEventHandler m_ElementAddedDelegate = ((CyvaTor.__CCodeEngine_ElementAddedEventHandler)(null));
        public CyvaTor.__CCodeEngine_ElementChangedEventHandler m_ElementChangedDelegate = ((CyvaTor.__CCodeEngine_ElementChangedEventHandler)(null));
        public CyvaTor.__CCodeEngine_ElementRemovedEventHandler m_ElementRemovedDelegate = ((CyvaTor.__CCodeEngine_ElementRemovedEventHandler)(null));
        public CyvaTor.__CCodeEngine_DocumentRefreshedEventHandler m_DocumentRefreshedDelegate = ((CyvaTor.__CCodeEngine_DocumentRefreshedEventHandler)(null));
        public int m_dwCookie = 0;
        public void ElementAdded(EnvDTE.CodeElement @a)
        {
            if ((this.m_ElementAddedDelegate != null))
            {
                this.m_ElementAddedDelegate(@a);
                return;
            }
        }
        public void ElementChanged(EnvDTE.CodeElement @a, EnvDTE80.vsCMChangeKind @b)
        {
            if ((this.m_ElementChangedDelegate != null))
            {
                this.m_ElementChangedDelegate(@a, @b);
                return;
            }
        }
        /// <summary>
        /// The parent stays an untyped object, as in the removed-event delegate, and is handed on
        /// exactly as it came.
        /// </summary>
        public void ElementRemoved(object @a, EnvDTE.CodeElement @b)
        {
            if ((this.m_ElementRemovedDelegate != null))
            {
                this.m_ElementRemovedDelegate(@a, @b);
                return;
            }
        }
        public void DocumentRefreshed(EnvDTE.Document @a)
        {
            if ((this.m_DocumentRefreshedDelegate != null))
            {
                this.m_DocumentRefreshedDelegate(@a);
                return;
            }
        }
        internal __CCodeEngine_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ElementAddedDelegate = null;
            this.m_ElementChangedDelegate = null;
            this.m_ElementRemovedDelegate = null;
            this.m_DocumentRefreshedDelegate = null;
        }
    }

    internal sealed partial class __CCodeEngine_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still connected and lets the connection point go, as removing the
        /// last handler does; Dispose calls it.
        /// </summary>
        public void Finalize()
        {
            // Locks the provider itself, so teardown cannot interleave with other code that locks
            // the same object while changing the sink list.
            lock (this)
            {
                // The connection point is null once torn down, so a second call returns here
                // instead of unadvising the same cookies again.
                if (m_ConnectionPoint == null)
                    return;
                // Each sink is disconnected by the cookie it kept; this has to run before the
                // connection point is released below, since Unadvise is a call on it.
                foreach (__CCodeEngine_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                // Drops the runtime's reference to the COM connection point; the field is cleared
                // next so nothing uses the released wrapper.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }


    internal sealed partial class __CCodeWndHandler_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still connected and lets the connection point go, as removing the
        /// last handler does; Dispose calls it.
        /// </summary>
        public void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Same teardown as the code-engine provider: each window-message sink is unadvised
                // by its cookie, then the point is released.
                foreach (__CCodeWndHandler_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }


    internal sealed partial class __CKeyboardEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still connected and lets the connection point go, as removing the
        /// last handler does; Dispose calls it.
        /// </summary>
        public void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Same teardown for the keyboard sinks: unadvise each by its cookie, then release
                // the point and clear both fields.
                foreach (__CKeyboardEvents_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
