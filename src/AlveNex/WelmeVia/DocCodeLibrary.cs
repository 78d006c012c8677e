/*
 * Connects a COM component's dispatch events to .NET delegates. The component calls the
 * __DocCodeLibrary methods by DispId on a __DocCodeLibrary_SinkHelper, which passes each call to
 * the delegate it stores. Managed code subscribes through __DocCodeLibrary_Event, whose add and
 * remove go to __DocCodeLibrary_EventProvider. The provider keeps the connection point and the
 * list of sinks, each holding its cookie, and its clean-up unadvises them.
 */
namespace WelmeVia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCodeLibrary_InsertIterativeCodeAskedEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NodeKey);

    [ComVisible(false)]
    public delegate void __DocCodeLibrary_MenuPopupAskedEventHandler(bool IsCodeNode, bool IsCCBranch, bool IsMCPNode, bool IsTest1, bool IsTest2, bool IsTest3);

    /// <summary>
    /// Dispatch-only source interface of the Code Library Explorer's document; the component fires by DispId.
    /// </summary>
    [ComImport, Guid("50AE5FEF-79F5-49E3-8801-175F24D7FC56"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocCodeLibrary
    {
        [DispId(1), PreserveSig, MethodImpl(MethodImplOptions.InternalCall)]
        void InsertIterativeCodeAsked([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NodeKey);
        [DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall)]
        void MenuPopupAsked(bool IsCodeNode, bool IsCCBranch, bool IsMCPNode, bool IsTest1, bool IsTest2, bool IsTest3);
    }

    /// <summary>
    /// The managed events of __DocCodeLibrary; the runtime hands each subscription to
    /// __DocCodeLibrary_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocCodeLibrary), typeof(__DocCodeLibrary_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocCodeLibrary_Event
    {
        event __DocCodeLibrary_InsertIterativeCodeAskedEventHandler InsertIterativeCodeAsked;
        event __DocCodeLibrary_MenuPopupAskedEventHandler MenuPopupAsked;
    }

    /// <summary>
    /// Receives the component's event calls and forwards each to the delegate that is set; a sink
    /// carries the delegate of one event only.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __DocCodeLibrary_SinkHelper : __DocCodeLibrary
    {
        public __DocCodeLibrary_InsertIterativeCodeAskedEventHandler m_InsertIterativeCodeAskedDelegate;
        public __DocCodeLibrary_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate;
        /// <summary>
        /// Cookie from advising this sink on the connection point; Finalize passes it to Unadvise
        /// to detach this sink.
        /// </summary>
        public int m_dwCookie;

        internal __DocCodeLibrary_SinkHelper()
        {
        }

        public void InsertIterativeCodeAsked(ref string NodeKey)
        {
            // A sink with no delegate for this event returns without doing anything, so calls for
            // the event it does not carry are dropped.
            if (m_InsertIterativeCodeAskedDelegate != null)
            {
                // NodeKey is passed by ref, so the handler's change reaches the caller's string.
                m_InsertIterativeCodeAskedDelegate(ref NodeKey);
            }
        }

        public void MenuPopupAsked(bool IsCodeNode, bool IsCCBranch, bool IsMCPNode, bool IsTest1, bool IsTest2, bool IsTest3)
        {
            if (m_MenuPopupAskedDelegate != null)
            {
                m_MenuPopupAskedDelegate(IsCodeNode, IsCCBranch, IsMCPNode, IsTest1, IsTest2, IsTest3);
            }
        }
    }

    internal sealed partial class __DocCodeLibrary_EventProvider
    {
        /// <summary>
        /// The explicit event accessors only forward to the provider's add_ and remove_ methods.
        /// </summary>
        event __DocCodeLibrary_InsertIterativeCodeAskedEventHandler __DocCodeLibrary_Event.InsertIterativeCodeAsked { add { add_InsertIterativeCodeAsked(value); } remove { remove_InsertIterativeCodeAsked(value); } }
        event __DocCodeLibrary_MenuPopupAskedEventHandler __DocCodeLibrary_Event.MenuPopupAsked { add { add_MenuPopupAsked(value); } remove { remove_MenuPopupAsked(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is let go.
        /// </summary>
        private new void Finalize()
        {
            lock (this)
            {
                // After one run m_ConnectionPoint is null, so a repeat call returns at once
                // instead of unadvising twice.
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                // Each sink is unadvised while the connection point is still held, because
                // Unadvise is called on it.
                foreach (__DocCodeLibrary_SinkHelper sink in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                }
                Marshal.ReleaseComObject(m_ConnectionPoint);
                // Both fields are nulled after the release, so a later call cannot use the
                // released object.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
