/*
 * Declares the COM contract of the code window hook and the managed side of its events.
 * CCodeWndHandlerClass is the object that gets created. Subscribing to CodeWindowMessage or
 * CodeWindowMessageEx on it goes to __CCodeWndHandler_EventProvider, which wraps the handler in a
 * __CCodeWndHandler_SinkHelper and advises that sink on the object's connection point for
 * __CCodeWndHandler. The object then calls the sink, and the sink calls the handler. The provider
 * looks up the connection point on the first subscription and releases it when the last sink is
 * removed or when it is disposed.
 */
namespace SolvaRen
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    // The code window hook of this edition's support library, whose messages reach the handlers of
    // __CCodeWndHandler (SolvaRen.cs): the members CyvaTor's CCodeWndHandlerClass declares for the
    // same library, and the event provider and sink that the runtime joins to its events. The IID and
    // CLSID are not in the files, so the GUIDs are new.

    [ComImport, Guid("E131D530-6A9F-4D01-B425-3848CA0CB3B8")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeWndHandler
    {
        /// <summary>
        /// [In, Out] on the ref marshals the DTE reference both ways, so whatever the component
        /// leaves in it is written back to the caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE);
        /// <summary>
        /// Late-bound calls dispatch by these DispIds, so each must stay equal to its twin on
        /// CCodeWndHandlerClass.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        void Shutdown();
    }

    /// <summary>
    /// Sharing the GUID of _CCodeWndHandler makes both names one COM interface; CoClass lets new
    /// CCodeWndHandler() create a CCodeWndHandlerClass.
    /// </summary>
    [ComImport, Guid("E131D530-6A9F-4D01-B425-3848CA0CB3B8"), CoClass(typeof(CCodeWndHandlerClass))]
    public interface CCodeWndHandler : _CCodeWndHandler, __CCodeWndHandler_Event
    {
    }

    /// <summary>
    /// ComEventInterface makes the runtime route event add and remove calls on this interface to a
    /// __CCodeWndHandler_EventProvider built for the COM object.
    /// </summary>
    [ComEventInterface(typeof(__CCodeWndHandler), typeof(__CCodeWndHandler_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCodeWndHandler_Event
    {
        event __CCodeWndHandler_CodeWindowMessageExEventHandler CodeWindowMessageEx;
        event __CCodeWndHandler_CodeWindowMessageEventHandler CodeWindowMessage;
    }

    /// <summary>
    /// ComSourceInterfaces names __CCodeWndHandler as the object's outgoing interface, in a list
    /// ended by two null characters.
    /// </summary>
    [ComImport, Guid("5FC93387-AE6A-4B84-BFB3-C73972E9D072"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("SolvaRen.__CCodeWndHandler\0\0")]
    public class CCodeWndHandlerClass : _CCodeWndHandler, CCodeWndHandler, __CCodeWndHandler_Event
    {
        /// <summary>
        /// No body: for a ComImport class the runtime turns each extern call, event accessors
        /// included, into a call on the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void Shutdown();

        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeWndHandler_CodeWindowMessageExEventHandler CodeWindowMessageEx;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeWndHandler_CodeWindowMessageEventHandler CodeWindowMessage;
    }

    /// <summary>
    /// A sink carries one handler: each add accessor sets just one of the two delegate fields, so
    /// the other callback finds null and does nothing.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class __CCodeWndHandler_SinkHelper : __CCodeWndHandler
    {
        public __CCodeWndHandler_CodeWindowMessageExEventHandler m_CodeWindowMessageExDelegate;
        public __CCodeWndHandler_CodeWindowMessageEventHandler m_CodeWindowMessageDelegate;
        /// <summary>
        /// Cookie returned by Advise, needed to Unadvise this exact sink later.
        /// </summary>
        public int m_dwCookie;

        internal __CCodeWndHandler_SinkHelper()
        {
        }

        /// <summary>
        /// lplRetVal and msghkHwnd are by ref, so a handler's writes reach the caller on the COM
        /// side.
        /// </summary>
        public void CodeWindowMessageEx(int MsgVal, int wParam, int lParam, ref int lplRetVal, ref int msghkHwnd)
        {
            if (m_CodeWindowMessageExDelegate != null)
                m_CodeWindowMessageExDelegate(MsgVal, wParam, lParam, ref lplRetVal, ref msghkHwnd);
        }

        public void CodeWindowMessage(int MsgVal, int wParam, int lParam, ref int lplRetVal)
        {
            if (m_CodeWindowMessageDelegate != null)
                m_CodeWindowMessageDelegate(MsgVal, wParam, lParam, ref lplRetVal);
        }
    }

    /// <summary>
    /// Each handler gets its own sink, advised on the source's connection point for
    /// __CCodeWndHandler; removing the last one releases the connection point, and Dispose
    /// unadvises whatever is still connected.
    /// </summary>
    internal sealed class __CCodeWndHandler_EventProvider : __CCodeWndHandler_Event, IDisposable
    {
        private readonly IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        public __CCodeWndHandler_EventProvider(object ConnectionPointContainerObject)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)ConnectionPointContainerObject;
        }

        /// <summary>
        /// Each add builds a new sink even for a handler already added, so adding one delegate
        /// twice advises two sinks and it runs twice per message; each remove then takes away one
        /// of them.
        /// </summary>
        event __CCodeWndHandler_CodeWindowMessageExEventHandler __CCodeWndHandler_Event.CodeWindowMessageEx
        {
            add { Add(new __CCodeWndHandler_SinkHelper { m_CodeWindowMessageExDelegate = value }); }
            remove { Remove(sink => value.Equals(sink.m_CodeWindowMessageExDelegate)); }
        }

        event __CCodeWndHandler_CodeWindowMessageEventHandler __CCodeWndHandler_Event.CodeWindowMessage
        {
            add { Add(new __CCodeWndHandler_SinkHelper { m_CodeWindowMessageDelegate = value }); }
            remove { Remove(sink => value.Equals(sink.m_CodeWindowMessageDelegate)); }
        }

        /// <summary>
        /// The first call finds the connection point and makes the list; later calls reuse both. If
        /// Advise throws, the sink is not listed.
        /// </summary>
        private void Add(__CCodeWndHandler_SinkHelper sink)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Guid iid = typeof(__CCodeWndHandler).GUID;
                    m_ConnectionPointContainer.FindConnectionPoint(ref iid, out m_ConnectionPoint);
                    m_aEventSinkHelpers = new ArrayList();
                }
                m_ConnectionPoint.Advise(sink, out sink.m_dwCookie);
                m_aEventSinkHelpers.Add(sink);
            }
        }

        /// <summary>
        /// Handles at most one sink, the earliest added that matches; returning right after the
        /// list changes keeps the foreach from going on over a modified list, which would throw.
        /// </summary>
        private void Remove(Predicate<__CCodeWndHandler_SinkHelper> matches)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers == null)
                    return;
                foreach (__CCodeWndHandler_SinkHelper sink in m_aEventSinkHelpers)
                {
                    if (!matches(sink))
                        continue;
                    m_aEventSinkHelpers.Remove(sink);
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    // Example: with two sinks, removing one leaves count 1 and the connection
                    // point stays; removing the other gives count 0, so it is released and both
                    // fields cleared, and the next Add looks it up again.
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

        /// <summary>
        /// Afterwards both fields are null, so a second Dispose returns at once and a later Add
        /// starts over.
        /// </summary>
        public void Dispose()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (__CCodeWndHandler_SinkHelper sink in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
