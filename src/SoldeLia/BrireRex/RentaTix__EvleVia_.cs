/*
 * Declares the .NET interop types for a COM tip-window component and routes its two timer
 * callbacks to .NET event handlers. Each handler added to an event on the event provider gets its
 * own sink object, which is registered with the component's connection point, and the cookie that
 * comes back is stored on that sink. When the component raises OnTimer or CloseOnTimer through the
 * sink, the sink calls the delegate it holds. Removing a handler unregisters its sink. When the
 * last sink is gone, the provider drops the connection point and sink list, so the next add looks
 * them up again.
 */
#pragma warning disable 1591

namespace BrireRex
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Handler type for the OnTimer callback; it takes no arguments, so the handler learns nothing
    /// from the callback beyond the fact that it fired.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CPropertyTips_OnTimerEventHandler();
    
    [ComVisible(false)]
    public delegate void __CPropertyTips_CloseOnTimerEventHandler();
    
    
    /// <summary>
    ///Abstrakte C-COM-Serverklasse von RentaTix.
    /// </summary>
    [Guid("B08A7B0F-4432-4EA2-8BB5-F40A31484E24")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CPropertyTips
    {
        
        /// <summary>
        /// The dispatch IDs 1 and 2 are how the COM source picks the callback, so they must match
        /// the sink's methods and cannot be renumbered.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSig()]
        void OnTimer();
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [PreserveSig()]
        void CloseOnTimer();
    }
    
    
    /// <summary>
    ///C-COM-Serverklasse von RentaTix.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __CPropertyTips_SinkHelper : __CPropertyTips
    {
        
        /// <summary>
        /// Cookie returned by Advise; the same value must be passed to Unadvise later to unregister
        /// this exact sink.
        /// </summary>
        public int m_dwCookie = 0;
        
        /// <summary>
        /// Each sink is created for a single subscription, so only one of its two delegate fields
        /// is set and the other stays null.
        /// </summary>
        public __CPropertyTips_OnTimerEventHandler m_OnTimerDelegate = null;
        
        public void OnTimer()
        {
            // The null check makes OnTimer a no-op on a sink that was registered for CloseOnTimer
            // instead.
            if ((m_OnTimerDelegate != null))
            {
                m_OnTimerDelegate();
            }
        }
        
        public __CPropertyTips_CloseOnTimerEventHandler m_CloseOnTimerDelegate = null;
        
        public void CloseOnTimer()
        {
            if ((m_CloseOnTimerDelegate != null))
            {
                m_CloseOnTimerDelegate();
            }
        }
    }

    /// <summary>
    /// ConnectionPoint für CPropertyTips
    /// </summary>
    internal sealed partial class __CPropertyTips_EventProvider : __CPropertyTips_Event, IDisposable
    {
        /// <summary>
        /// Container passed to the constructor; Init asks it for the connection point, so it must
        /// be valid before the first handler is added.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds every advised sink, of both event kinds, so remove can find the one whose delegate
        /// matches.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null until the first add and again after the last remove; add uses this null state to
        /// decide whether Init must run.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Looks up the connection point for the callback interface and starts an empty sink list,
        /// so the two fields are always set together.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint tmp = null;
            // Builds the connection point's interface ID from a fixed byte array rather than from
            // a GUID string.
            System.Guid g = new System.Guid(new byte[] {15, 123, 138, 176, 50, 68, 162, 78, 139, 181, 244, 10, 49, 72, 78, 36});
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out tmp);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.UCOMIConnectionPoint)(tmp));
            this.m_aEventSinkHelpers = new ArrayList();
        }
        
        public event __CPropertyTips_OnTimerEventHandler OnTimer
        {
            add
            {
                lock (this)
                {
                    // Initialize if this is the first add
                    if ((this.m_ConnectionPoint == null))
                    {
                        // On the first add, and on the first add after the last remove, the
                        // connection point and sink list are set up afresh.
                        this.Init();
                    }
                    // Create a new sink
                    __CPropertyTips_SinkHelper EventSink = new __CPropertyTips_SinkHelper();
                    // If Advise throws, the cookie and delegate are never stored and the sink is
                    // not added, so no stale entry remains.
                    int Cookie;
                    // Start listening...
                    this.m_ConnectionPoint.Advise(EventSink, out Cookie);
                    EventSink.m_dwCookie = Cookie;
                    // The delegate is set only after Advise returns, so a callback that arrives
                    // during Advise finds a null delegate and does nothing.
                    EventSink.m_OnTimerDelegate = value;
                    // Add the sink to the collection
                    this.m_aEventSinkHelpers.Add(EventSink);
                }
            }
            remove
            {
                lock (this)
                {
                    // Size is the count before removal, and the loop returns right after RemoveAt,
                    // so the shifted indices are never read.
                    int size = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < size); index = (index + 1))
                    {
                        __CPropertyTips_SinkHelper EventSink = ((__CPropertyTips_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // The match uses delegate equality, so the same handler added twice is
                        // removed one sink at a time, first match first.
                        if (((EventSink.m_OnTimerDelegate != null) 
                                    && EventSink.m_OnTimerDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            // Unregisters with the stored cookie, so the component stops calling
                            // this sink; if no sink matches the handler, remove does nothing.
                            this.m_ConnectionPoint.Unadvise(EventSink.m_dwCookie);
                            // A size of 1 before removal means the list is now empty. For example,
                            // if one sink was removed from a count of 1, both fields are cleared
                            // and the next add calls Init again.
                            if ((size <= 1))
                            {
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            return;
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Works the same way as OnTimer, but stores and matches the CloseOnTimer delegate; sinks
        /// of both kinds share one list and one connection point.
        /// </summary>
        public event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer
        {
            add
            {
                lock (this)
                {
                    // Initialize if this is the first add
                    if ((this.m_ConnectionPoint == null))
                    {
                        this.Init();
                    }
                    // Create a new sink
                    __CPropertyTips_SinkHelper EventSink = new __CPropertyTips_SinkHelper();
                    int Cookie;
                    // Start listening...
                    this.m_ConnectionPoint.Advise(EventSink, out Cookie);
                    EventSink.m_dwCookie = Cookie;
                    EventSink.m_CloseOnTimerDelegate = value;
                    // Add the sink to the collection
                    this.m_aEventSinkHelpers.Add(EventSink);
                }
            }
            remove
            {
                lock (this)
                {
                    int size = this.m_aEventSinkHelpers.Count;
                    for (int index = 0; (index < size); index = (index + 1))
                    {
                        __CPropertyTips_SinkHelper EventSink = ((__CPropertyTips_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        if (((EventSink.m_CloseOnTimerDelegate != null) 
                                    && EventSink.m_CloseOnTimerDelegate.Equals(value)))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(EventSink.m_dwCookie);
                            if ((size <= 1))
                            {
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The cast throws if the object does not implement the connection point container
        /// interface; the connection point itself is not looked up until a handler is added.
        /// </summary>
        public __CPropertyTips_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.UCOMIConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Inherited from IDisposable
        /// </summary>
        public void Dispose()
        {
            // Finds the non-public Finalize method by reflection and invokes it on this instance.
            typeof(__CPropertyTips_EventProvider).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            // Suppresses the finalizer after the explicit call, so it does not run a second time
            // when the object is collected.
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    ///Definition von C-COM-Serverklasse _CPropertyTips
    /// </summary>
    [Guid("B3AE29A9-293E-446F-A212-A93BD57AEBDF")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface _CPropertyTips
    {
        
        /// <summary>
        /// Visible returns a COM VARIANT_BOOL, which the marshaling attribute turns into a .NET
        /// bool.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        bool Visible();
        
        /// <summary>
        /// All three arguments are passed by reference; hMainWnd is an in/out integer, so the
        /// component may write back to the caller's variable.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject, 
                        [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE VBEObject, 
                        [In(), Out()] ref int hMainWnd);
        
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Shutdown();
        
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoveItems();
        
        /// <summary>
        /// The second string is optional for COM callers, but it is still declared as a
        /// by-reference BSTR.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddItem([MarshalAs(UnmanagedType.BStr)] ref string String1, 
                        [Optional(), MarshalAs(UnmanagedType.BStr)] ref string String2);
        
        /// <summary>
        /// X and Y are passed in and out, so the caller's coordinate variables may change after the
        /// call.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowTipWindow([In(), Out()] ref int X, 
                        [In(), Out()] ref int Y);
        
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void HideTipWindow();
        
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void StartTimer();
        
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void StopTimer();
        
        /// <summary>
        /// The interval travels by reference, like the other in/out integers of this interface.
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetTimerInterval([In(), Out()] ref int iInterval);
    }
    
    /// <summary>
    ///C-COM-Serverklasse von RentaTix.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("BrireRex.__CPropertyTips\0\0")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("9439FFAF-8D87-4F57-BA70-F5F76375239E")]
    [ComImport()]
    public partial class CPropertyTipsClass : _CPropertyTips, CPropertyTips, __CPropertyTips_Event
    {
        
        /// <summary>
        /// These extern members have no managed body; because the class is a COM import, the
        /// runtime forwards each call to the COM object by the same dispatch ID as in
        /// _CPropertyTips.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.VariantBool)]
        public virtual extern bool Visible();
        
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject, 
                        [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE VBEObject, 
                        [In(), Out()] ref int hMainWnd);
        
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Shutdown();
        
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void RemoveItems();
        
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddItem([MarshalAs(UnmanagedType.BStr)] ref string String1, 
                        [Optional(), MarshalAs(UnmanagedType.BStr)] ref string String2);
        
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowTipWindow([In(), Out()] ref int X, 
                        [In(), Out()] ref int Y);
        
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void HideTipWindow();
        
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void StartTimer();
        
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void StopTimer();
        
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SetTimerInterval([In(), Out()] ref int iInterval);
    }
}

#pragma warning restore 1591
