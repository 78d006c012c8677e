namespace BrireRex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface of the property tips window (New CPropertyTips): the default interface
    /// _CPropertyTips joined with the events of __CPropertyTips.
    /// </summary>
    [ComImport, Guid("B3AE29A9-293E-446F-A212-A93BD57AEBDF"), CoClass(typeof(CPropertyTipsClass))]
    public interface CPropertyTips : _CPropertyTips, __CPropertyTips_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CPropertyTips; the runtime hands each
    /// subscription to __CPropertyTips_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CPropertyTips), typeof(__CPropertyTips_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("5C0E8F6B-3A7D-4E21-9B84-D2F61A07C3E5")]
    public interface __CPropertyTips_Event
    {
        event __CPropertyTips_OnTimerEventHandler OnTimer;
        event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;
    }

    public partial class CPropertyTipsClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CPropertyTips_OnTimerEventHandler OnTimer;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;
    }
}
