namespace CyreDex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface of the commands spy (New CCommandsSpy): the default interface
    /// _CCommandsSpy joined with the events of __CCommandsSpy.
    /// </summary>
    [ComImport, Guid("1DD9161F-B63A-4313-B860-382051D9BE62"), CoClass(typeof(CCommandsSpyClass))]
    public interface CCommandsSpy : _CCommandsSpy, __CCommandsSpy_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CCommandsSpy; the runtime hands each
    /// subscription to __CCommandsSpy_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CCommandsSpy), typeof(__CCommandsSpy_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("F076D38F-8BAC-45B8-B785-BF341FF3AF5D")]
    public interface __CCommandsSpy_Event
    {
        event __CCommandsSpy_BeforeExecuteEventHandler BeforeExecute;
        event __CCommandsSpy_AfterExecuteEventHandler AfterExecute;
    }

    public partial class CCommandsSpyClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCommandsSpy_BeforeExecuteEventHandler BeforeExecute;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCommandsSpy_AfterExecuteEventHandler AfterExecute;
    }

    internal sealed partial class __CCommandsSpy_EventProvider
    {
        event __CCommandsSpy_BeforeExecuteEventHandler __CCommandsSpy_Event.BeforeExecute { add { add_BeforeExecute(value); } remove { remove_BeforeExecute(value); } }
        event __CCommandsSpy_AfterExecuteEventHandler __CCommandsSpy_Event.AfterExecute { add { add_AfterExecute(value); } remove { remove_AfterExecute(value); } }
    }
}
