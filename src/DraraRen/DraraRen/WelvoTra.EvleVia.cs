/*
 * Adapts three COM-style event interfaces, for keyboard, code window messages and code model
 * changes, to .NET delegates. Each sealed class implements one interface and keeps one public
 * delegate field per interface method. When the event source calls a method, the class forwards
 * the arguments to that field's delegate if one is set, and otherwise does nothing. Handlers are
 * attached by assigning those fields after construction, and each class also carries an integer
 * cookie field that starts at zero. Warning 1591, missing XML documentation on public members, is
 * suppressed across the file.
 */
#pragma warning disable 1591

namespace DraraRen
{
    /// <summary>
    /// Eventhandler class for Keyboard Events 
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CKeyboardEvents_SinkHelper : DraraRen.__CKeyboardEvents
    {
        /// <summary>
        /// Each handler field may be null, and a method whose field is null returns without acting,
        /// so events are dropped until code assigns a delegate here; assigning with = replaces any
        /// earlier handler.
        /// </summary>
        public DraraRen.__CKeyboardEvents_KeyDownEventHandler m_KeyDownDelegate = ((DraraRen.__CKeyboardEvents_KeyDownEventHandler)(null));
        public DraraRen.__CKeyboardEvents_KeyUpEventHandler m_KeyUpDelegate = ((DraraRen.__CKeyboardEvents_KeyUpEventHandler)(null));
        public DraraRen.__CKeyboardEvents_KeyDownExEventHandler m_KeyDownExDelegate = ((DraraRen.__CKeyboardEvents_KeyDownExEventHandler)(null));
        public DraraRen.__CKeyboardEvents_KeyUpExEventHandler m_KeyUpExDelegate = ((DraraRen.__CKeyboardEvents_KeyUpExEventHandler)(null));
        /// <summary>
        /// Only the constructor writes this field in the code here and nothing here reads it, so it
        /// stays zero unless outside code sets it.
        /// </summary>
        public int m_dwCookie = 0;
        /// <summary>
        /// Arguments pass by ref, so any value the handler writes to a or b flows back to the
        /// caller of this interface method; with no handler they come back unchanged.
        /// </summary>
        public void KeyDown(ref int @a, ref System.Int16 @b)
        {
            if ((this.m_KeyDownDelegate != null))
            {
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

        /// <summary>
        /// Same forwarding as KeyDown, but both arguments are 16-bit.
        /// </summary>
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
        /// Internal, so only code in this assembly can create a sink; it leaves every handler null
        /// and the cookie at zero.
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
    /// ClassInterfaceType.None exposes this class to COM only through the interface it implements,
    /// and FHidden hides it from type library browsers; the keyboard and code model sinks carry the
    /// same two attributes.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __CCodeWndHandler_SinkHelper : DraraRen.__CCodeWndHandler
    {
        public DraraRen.__CCodeWndHandler_CodeWindowMessageExEventHandler m_CodeWindowMessageExDelegate = ((DraraRen.__CCodeWndHandler_CodeWindowMessageExEventHandler)(null));
        public DraraRen.__CCodeWndHandler_CodeWindowMessageEventHandler m_CodeWindowMessageDelegate = ((DraraRen.__CCodeWndHandler_CodeWindowMessageEventHandler)(null));
        public int m_dwCookie = 0;
        /// <summary>
        /// The first three arguments go to the handler by value, so only d and e can carry values
        /// back to the caller.
        /// </summary>
        public void CodeWindowMessageEx(int @a, int @b, int @c, ref int @d, ref int @e)
        {
            if ((this.m_CodeWindowMessageExDelegate != null))
            {
                this.m_CodeWindowMessageExDelegate(@a, @b, @c, ref @d, ref @e);
                return;
            }
        }

        /// <summary>
        /// Like CodeWindowMessageEx without the fifth argument; only d is passed by ref.
        /// </summary>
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

    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __CCodeEngine_SinkHelper : DraraRen.__CCodeEngine
    {
        /// <summary>
        /// Unlike the other sinks, every argument here passes by value, so handlers receive code
        /// model objects but cannot hand different ones back to the caller.
        /// </summary>
        public DraraRen.__CCodeEngine_ElementAddedEventHandler m_ElementAddedDelegate = ((DraraRen.__CCodeEngine_ElementAddedEventHandler)(null));
        public DraraRen.__CCodeEngine_ElementChangedEventHandler m_ElementChangedDelegate = ((DraraRen.__CCodeEngine_ElementChangedEventHandler)(null));
        public DraraRen.__CCodeEngine_ElementRemovedEventHandler m_ElementRemovedDelegate = ((DraraRen.__CCodeEngine_ElementRemovedEventHandler)(null));
        public DraraRen.__CCodeEngine_DocumentRefreshedEventHandler m_DocumentRefreshedDelegate = ((DraraRen.__CCodeEngine_DocumentRefreshedEventHandler)(null));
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
        /// The removed element is the second argument; the first is typed only as object and is
        /// forwarded untouched.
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

        /// <summary>
        /// Starts with all four handlers null, so every code model event is ignored until a field
        /// is assigned.
        /// </summary>
        internal __CCodeEngine_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ElementAddedDelegate = null;
            this.m_ElementChangedDelegate = null;
            this.m_ElementRemovedDelegate = null;
            this.m_DocumentRefreshedDelegate = null;
        }
    }
}
#pragma warning restore 1591
