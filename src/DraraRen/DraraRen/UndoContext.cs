/*
 * Declares managed views of COM interfaces so .NET code can call a COM component and receive its
 * notifications. Two interfaces, one for an undo context and one for a window subclass, are called
 * into by managed code. Three others are dispatch-only interfaces whose members report code
 * element changes, code-window messages and keystrokes. Each of the ten delegates at the end
 * copies the signature of one of those notification members, so managed handlers can be typed to
 * match them exactly. Every interface carries ComImport, so calls go through the runtime's COM
 * wrapper, and the Guid and DispId values must match the component's type library.
 */
using System;

namespace DraraRen
{
    /// <summary>
    /// ComImport with a fixed Guid makes the runtime bind this type by that interface identifier.
    /// This interface is not marked dispatch-only, so the declared member order must stay as it is.
    /// The TypeLibType flags are OR-ed together and cast to short because the attribute constructor
    /// takes a short.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("0700D40C-450D-4021-9D6F-C73AB1247F11")]
    [System.Runtime.InteropServices.TypeLibType((short)(0x1000 | 0x0080 | 0x0040 | 0x0010))]
    public interface _CUndoContext
    {
        /// <summary>
        /// The automation object is passed by ref as an interface pointer, so the COM side can
        /// write a different object back into the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x60030004)]
        void Init([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] ref EnvDTE80.DTE2 dteMain);

        /// <summary>
        /// Name travels as a BSTR by reference. Strict is marked optional with a default of true,
        /// so a late-bound caller that omits it gets true. Being In/Out, Strict can be changed by
        /// the callee.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x60030005)]
        void OpenContext([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Name, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool Strict);

        [System.Runtime.InteropServices.DispId(0x60030006)]
        void SetAborted();

        [System.Runtime.InteropServices.DispId(0x60030007)]
        void CloseContext();
        /// <summary>
        /// Only a getter is declared, so this interface lets managed code ask whether a context is
        /// open but not set it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x60030008)]
        bool IsOpen { get; }
    }
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("CC96C027-0FD8-42D1-8B38-EEE11A444333")]
    [System.Runtime.InteropServices.TypeLibType((short)(0x1000 | 0x0080 | 0x0040 | 0x0010))]
    public interface _ISubclass
    {
        /// <summary>
        /// The getter and setter share one dispatch id, which is how COM exposes a single property
        /// as two accessor methods. Declaring them as plain methods lets the setter take its value
        /// by reference.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x68030000)]
        EMsgResponse get_MsgResponse();

        [System.Runtime.InteropServices.DispId(0x68030000)]
        void set_MsgResponse([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref EMsgResponse value);

        /// <summary>
        /// Window handle, message and both parameters travel as 32-bit ints, and the int result
        /// goes back to whoever dispatched the message.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x60030001)]
        int WindowProc([System.Runtime.InteropServices.In] int hwnd, [System.Runtime.InteropServices.In] int MessageValue, [System.Runtime.InteropServices.In] int wParam, [System.Runtime.InteropServices.In] int lParam);
    }
    /// <summary>
    /// InterfaceType value 2 makes this interface dispatch-only, so calls are routed through
    /// IDispatch by DispId rather than by member position.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("C1A22DF3-482A-4325-8977-19F498BFAAE5")]
    [System.Runtime.InteropServices.InterfaceType((short)2)]
    [System.Runtime.InteropServices.TypeLibType((short)(0x1000 | 0x0080 | 0x0010))]
    public interface __CCodeEngine
    {
        [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.InteropServices.PreserveSig]
        void ElementAdded([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.CodeElement Element);

        /// <summary>
        /// Change reports what kind of modification happened to Element, as a vsCMChangeKind value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.InteropServices.PreserveSig]
        void ElementChanged([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.CodeElement Element, [System.Runtime.InteropServices.In] EnvDTE80.vsCMChangeKind Change);

        /// <summary>
        /// Parent is marshaled as a plain IDispatch object rather than a typed interface, so a
        /// handler must cast it or use late binding to inspect it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(3)]
        [System.Runtime.InteropServices.PreserveSig]
        void ElementRemoved([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Parent, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.CodeElement Element);

        [System.Runtime.InteropServices.DispId(4)]
        [System.Runtime.InteropServices.PreserveSig]
        void DocumentRefreshed([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.Document oDocument);
    }
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("60183487-0EE6-467C-A351-9C2C6489B9FC")]
    [System.Runtime.InteropServices.InterfaceType((short)2)]
    [System.Runtime.InteropServices.TypeLibType((short)(0x1000 | 0x0080 | 0x0010))]
    public interface __CCodeWndHandler
    {
        /// <summary>
        /// lplRetVal and msghkHwnd are In/Out, so a handler can overwrite them and the new values
        /// flow back to the caller. The plain form at DispId 2 carries only the return value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.InteropServices.PreserveSig]
        void CodeWindowMessageEx([System.Runtime.InteropServices.In] int MsgVal, [System.Runtime.InteropServices.In] int wParam, [System.Runtime.InteropServices.In] int lParam, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int lplRetVal, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int msghkHwnd);

        [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.InteropServices.PreserveSig]
        void CodeWindowMessage([System.Runtime.InteropServices.In] int MsgVal, [System.Runtime.InteropServices.In] int wParam, [System.Runtime.InteropServices.In] int lParam, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int lplRetVal);
    }
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("1729314B-D4E6-4D3F-AEC1-441103F4EA98")]
    [System.Runtime.InteropServices.InterfaceType((short)2)]
    [System.Runtime.InteropServices.TypeLibType((short)(0x1000 | 0x0080 | 0x0010))]
    public interface __CKeyboardEvents
    {
        /// <summary>
        /// KeyCode and Shift are passed by reference in both directions, so a handler can change
        /// them and the caller sees the new values.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1)]
        [System.Runtime.InteropServices.PreserveSig]
        void KeyDown([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);

        [System.Runtime.InteropServices.DispId(2)]
        [System.Runtime.InteropServices.PreserveSig]
        void KeyUp([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);

        /// <summary>
        /// The Ex variants carry KeyCode as a 16-bit short instead of an int, so code copying a key
        /// between the two forms has to convert the width.
        /// </summary>
        [System.Runtime.InteropServices.DispId(3)]
        [System.Runtime.InteropServices.PreserveSig]
        void KeyDownEx([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);

        [System.Runtime.InteropServices.DispId(4)]
        [System.Runtime.InteropServices.PreserveSig]
        void KeyUpEx([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);
    }
    /// <summary>
    /// ComVisible(false) keeps this delegate out of anything exported to COM. Its parameters,
    /// including the marshaling attributes, repeat ElementAdded's, so a handler matches that
    /// notification exactly.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CCodeEngine_ElementAddedEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.CodeElement Element);
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CCodeEngine_ElementChangedEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.CodeElement Element, [System.Runtime.InteropServices.In] EnvDTE80.vsCMChangeKind Change);
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CCodeEngine_ElementRemovedEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Parent, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.CodeElement Element);
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CCodeEngine_DocumentRefreshedEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] EnvDTE.Document oDocument);
    /// <summary>
    /// As in the interface member, lplRetVal and msghkHwnd are ref, so a handler bound through this
    /// delegate can still hand values back.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CCodeWndHandler_CodeWindowMessageExEventHandler([System.Runtime.InteropServices.In] int MsgVal, [System.Runtime.InteropServices.In] int wParam, [System.Runtime.InteropServices.In] int lParam, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int lplRetVal, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int msghkHwnd);
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CCodeWndHandler_CodeWindowMessageEventHandler([System.Runtime.InteropServices.In] int MsgVal, [System.Runtime.InteropServices.In] int wParam, [System.Runtime.InteropServices.In] int lParam, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int lplRetVal);
    /// <summary>
    /// Each of the four keyboard delegates keeps the int or short KeyCode width of its matching
    /// interface member. A KeyDown handler therefore cannot serve as a KeyDownEx handler without
    /// adapting it.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyDownEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyUpEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref int KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyDownExEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);
    /// <summary>
    /// KeyUpEx mirrors KeyDownEx's short-typed ref parameters. It completes the one-to-one pairing
    /// of the ten delegates with the members of the three notification interfaces: four for the
    /// code engine, two for the window handler and four for the keyboard.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyUpExEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short KeyCode, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out] ref short Shift);
}
