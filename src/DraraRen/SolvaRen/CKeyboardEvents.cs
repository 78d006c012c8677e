/*
 * Declares the keyboard hook's COM contract and the managed side of its KeyDownEx and KeyUpEx
 * events. __CKeyboardEvents is the dispinterface the component calls; __CKeyboardEvents_SinkHelper
 * implements it and forwards each call to one stored handler. __CKeyboardEvents_EventProvider
 * makes a sink per subscribed handler and advises it on the object's connection point. It
 * unadvises the sink on removal and releases the connection point once no sink is left.
 */
namespace SolvaRen
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    // The system keyboard hook of this edition's support library: creating a CKeyboardEventsClass
    // installs it, releasing it removes it, and its key events reach the handlers through the event
    // provider and sink below; the events are the two its callers handle, KeyDownEx and KeyUpEx, as
    // DraraRen.__CKeyboardEvents declares them for the same library. The IIDs and CLSID are not in
    // the files, so the GUIDs are new.

    [ComImport, Guid("BE5EB3EF-D50D-4919-86B6-3739423C4009"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CKeyboardEvents
    {
        /// <summary>
        /// InterfaceIsIDispatch makes this a pure dispinterface: the component calls through
        /// IDispatch by DispId 3 and 4, so those numbers, not the method order, must match its
        /// event IDs.
        /// </summary>
        [DispId(3), PreserveSig]
        void KeyDownEx([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        [DispId(4), PreserveSig]
        void KeyUpEx([In, Out] ref short KeyCode, [In, Out] ref short Shift);
    }

    /// <summary>
    /// Same signatures as the sink methods; the ref shorts let a handler change KeyCode and Shift,
    /// and the changed values go back to the component.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyDownExEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);
    [ComVisible(false)]
    public delegate void __CKeyboardEvents_KeyUpExEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComImport, Guid("AA7C3211-3FA2-461D-8F08-813B069BB399")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CKeyboardEvents
    {
    }

    /// <summary>
    /// Same GUID as _CKeyboardEvents, so both are one COM interface; CoClass lets new
    /// CKeyboardEvents() create a CKeyboardEventsClass.
    /// </summary>
    [ComImport, Guid("AA7C3211-3FA2-461D-8F08-813B069BB399"), CoClass(typeof(CKeyboardEventsClass))]
    public interface CKeyboardEvents : _CKeyboardEvents, __CKeyboardEvents_Event
    {
    }

    // Mono has no event providers: it calls the component's own implementation of this interface, found by the Guid.
    [ComEventInterface(typeof(__CKeyboardEvents), typeof(__CKeyboardEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("18B0BD82-B653-43FD-B98F-2DDFE3D4DFFB")]
    public interface __CKeyboardEvents_Event
    {
        event __CKeyboardEvents_KeyDownExEventHandler KeyDownEx;
        event __CKeyboardEvents_KeyUpExEventHandler KeyUpEx;
    }

    /// <summary>
    /// ClassInterfaceType.None: the class exposes only the interfaces it lists, with
    /// __CKeyboardEvents named as its source.
    /// </summary>
    [ComImport, Guid("600951B7-A843-498D-9D11-851BBE934DFC"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("SolvaRen.__CKeyboardEvents\0\0")]
    public class CKeyboardEventsClass : _CKeyboardEvents, CKeyboardEvents, __CKeyboardEvents_Event
    {
        /// <summary>
        /// Extern accessors with no body; the runtime routes add and remove to the event provider.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CKeyboardEvents_KeyDownExEventHandler KeyDownEx;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CKeyboardEvents_KeyUpExEventHandler KeyUpEx;
    }

    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __CKeyboardEvents_SinkHelper : __CKeyboardEvents
    {
        /// <summary>
        /// At most one of these two is set per sink, by the add accessor that made it.
        /// </summary>
        public __CKeyboardEvents_KeyDownExEventHandler m_KeyDownExDelegate;
        public __CKeyboardEvents_KeyUpExEventHandler m_KeyUpExDelegate;
        /// <summary>
        /// Filled by Advise through an out argument, and passed back to Unadvise to detach this
        /// sink.
        /// </summary>
        public int m_dwCookie;

        internal __CKeyboardEvents_SinkHelper()
        {
        }

        /// <summary>
        /// Forwards only when this sink was made for KeyDownEx; otherwise the call returns with
        /// KeyCode and Shift unchanged.
        /// </summary>
        public void KeyDownEx(ref short KeyCode, ref short Shift)
        {
            if (m_KeyDownExDelegate != null)
                m_KeyDownExDelegate(ref KeyCode, ref Shift);
        }

        public void KeyUpEx(ref short KeyCode, ref short Shift)
        {
            if (m_KeyUpExDelegate != null)
                m_KeyUpExDelegate(ref KeyCode, ref Shift);
        }
    }

    /// <summary>
    /// Each handler gets its own sink, advised on the source's connection point for
    /// __CKeyboardEvents; removing the last one releases the connection point, and Dispose
    /// unadvises whatever is still connected.
    /// </summary>
    internal sealed class __CKeyboardEvents_EventProvider : __CKeyboardEvents_Event, IDisposable
    {
        private readonly IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// The cast throws if the object has no connection points, so such a source fails here and
        /// not at first subscription.
        /// </summary>
        public __CKeyboardEvents_EventProvider(object ConnectionPointContainerObject)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)ConnectionPointContainerObject;
        }

        event __CKeyboardEvents_KeyDownExEventHandler __CKeyboardEvents_Event.KeyDownEx
        {
            // A new sink per add: subscribing the same delegate twice advises two sinks, and one
            // remove leaves one of them active.
            add { Add(new __CKeyboardEvents_SinkHelper { m_KeyDownExDelegate = value }); }
            // Delegate equality, so a different delegate for the same method on the same target
            // also matches.
            remove { Remove(sink => value.Equals(sink.m_KeyDownExDelegate)); }
        }

        event __CKeyboardEvents_KeyUpExEventHandler __CKeyboardEvents_Event.KeyUpEx
        {
            add { Add(new __CKeyboardEvents_SinkHelper { m_KeyUpExDelegate = value }); }
            remove { Remove(sink => value.Equals(sink.m_KeyUpExDelegate)); }
        }

        private void Add(__CKeyboardEvents_SinkHelper sink)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    // Asks for the connection point by the GUID on __CKeyboardEvents, which must
                    // be the IID the component fires through.
                    Guid iid = typeof(__CKeyboardEvents).GUID;
                    m_ConnectionPointContainer.FindConnectionPoint(ref iid, out m_ConnectionPoint);
                    m_aEventSinkHelpers = new ArrayList();
                }
                // Listed only after Advise returns, so a failing Advise adds nothing to the list.
                m_ConnectionPoint.Advise(sink, out sink.m_dwCookie);
                m_aEventSinkHelpers.Add(sink);
            }
        }

        private void Remove(Predicate<__CKeyboardEvents_SinkHelper> matches)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                    return;
                // Only the first match is removed; the return right after keeps the foreach from
                // continuing over the changed list.
                foreach (__CKeyboardEvents_SinkHelper sink in m_aEventSinkHelpers)
                {
                    if (!matches(sink))
                        continue;
                    m_aEventSinkHelpers.Remove(sink);
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    // With the last sink gone, the connection point is released and both fields go
                    // null; the next Add finds it again.
                    if (m_aEventSinkHelpers.Count == 0)
                    {
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                    return;
                }
            }
        }

        public void Dispose()
        {
            lock (this)
            {
                // A null connection point means no sinks, so a second Dispose, or a Dispose after
                // every handler was removed, does nothing.
                if (m_ConnectionPoint == null)
                    return;
                foreach (__CKeyboardEvents_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
