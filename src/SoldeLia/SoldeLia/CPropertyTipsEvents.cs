namespace SoldeLia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface of the property tips window (New CPropertyTips): the default interface
    /// _CPropertyTips joined with the events of __CPropertyTips.
    /// </summary>
    [ComImport, Guid("69E22E77-44B8-4E9A-AA84-1B2BD3E1CB4B"), CoClass(typeof(CPropertyTipsClass))]
    public interface CPropertyTips : _CPropertyTips, __CPropertyTips_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CPropertyTips; the runtime hands each
    /// subscription to __CPropertyTips_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CPropertyTips), typeof(__CPropertyTips_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("61A983E4-822A-4775-9BD1-A6FE628BCCE7")]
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
