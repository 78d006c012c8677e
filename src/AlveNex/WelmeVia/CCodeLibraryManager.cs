/*
 * Declares the managed COM interop view of a code library component whose Init takes an
 * EnvDTE80.DTE2 and DraraRen settings objects. It has a dual interface of eight methods and a
 * creatable class whose extern members the runtime forwards to the COM object. Event plumbing
 * carries the component's two events to managed delegates. Handlers attached to the class go
 * through __CCodeLibraryManager_Event to __CCodeLibraryManager_EventProvider, and the component
 * calls the provider's sinks by DispId through __CCodeLibraryManager. Teardown unadvises each sink
 * by its cookie and releases the connection point. These types live in WelmeVia, so they are
 * distinct from any same-named types elsewhere.
 */
namespace WelmeVia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual default interface of the Code Library Explorer: Init, then Create makes its tool
    /// window (WindowObject); the Various parts' CodeLibrary drive it and handle its events.
    /// Declared from those callers; the GUIDs of the interface and class are this declaration's own.
    /// </summary>
    [ComImport, Guid("E23C4BA9-4402-427E-A3D4-D54B16894414"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeLibraryManager
    {
        /// <summary>
        /// Each DispId, numbered upward from 0x60030000, must match the component's numbering
        /// because late-bound callers dispatch by it. All seven arguments are by reference, so the
        /// callee may replace the caller's references.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Create();
        /// <summary>
        /// The interface pointer returned comes back wrapped as an EnvDTE.Window.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void ShowToolWindow();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        void Shutdown();
        /// <summary>
        /// The explicit In and Out restate what ref already implies for marshaling, and the three
        /// arguments are Init's last three in order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        void RefreshContents([In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace);
        /// <summary>
        /// Name and Text are BSTRs passed by reference, so either may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        void InsertInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Name, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);
        /// <summary>
        /// The bool is returned as a two-byte VARIANT_BOOL, where true is -1 on the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        bool HandleCommand([MarshalAs(UnmanagedType.BStr)] ref string CommandName);
    }

    /// <summary>
    /// The coclass interface that callers declare and create (New CCodeLibraryManager).
    /// </summary>
    [ComImport, Guid("E23C4BA9-4402-427E-A3D4-D54B16894414"), CoClass(typeof(CCodeLibraryManagerClass))]
    public interface CCodeLibraryManager : _CCodeLibraryManager, __CCodeLibraryManager_Event
    {
    }

    /// <summary>
    /// The null-separated, double-null-ended ComSourceInterfaces string names the one source
    /// interface the class raises events through. ClassInterface None means only the listed
    /// interfaces are exposed.
    /// </summary>
    [ComImport, Guid("4F07B484-A452-424F-89EE-4F0A9049817B"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("WelmeVia.__CCodeLibraryManager\0\0")]
    public class CCodeLibraryManagerClass : _CCodeLibraryManager, CCodeLibraryManager, __CCodeLibraryManager_Event
    {
        /// <summary>
        /// These members have no managed body, because the runtime forwards each call to the COM
        /// object, so their signatures and DispIds must stay identical to _CCodeLibraryManager's.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Create();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern void ShowToolWindow();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        public virtual extern void RefreshContents([In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void InsertInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Name, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern bool HandleCommand([MarshalAs(UnmanagedType.BStr)] ref string CommandName);
        /// <summary>
        /// The runtime supplies add and remove and hands them to the event provider named by
        /// ComEventInterface.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeLibraryManager_InsertIterativeCodeAskedEventHandler InsertIterativeCodeAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeLibraryManager_MenuPopupAskedEventHandler MenuPopupAsked;
    }

    /// <summary>
    /// The delegate mirrors DispId 1 so that the sink can pass NodeKey on by reference, and a
    /// handler's assignment to it returns to the component.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeLibraryManager_InsertIterativeCodeAskedEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NodeKey);

    /// <summary>
    /// The six flags come by value, so a handler can only read them.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeLibraryManager_MenuPopupAskedEventHandler(bool IsCodeNode, bool IsCCBranch, bool IsMCPNode, bool IsTest1, bool IsTest2, bool IsTest3);

    /// <summary>
    /// Dispatch-only source interface of the Code Library Explorer; the component fires by DispId.
    /// </summary>
    [ComImport, Guid("97957E5B-5501-42EB-8A5D-164F81F2D799"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CCodeLibraryManager
    {
        /// <summary>
        /// The component fires through IDispatch with DispIds 1 and 2, so changing these numbers
        /// would misroute its calls.
        /// </summary>
        [DispId(1), PreserveSig, MethodImpl(MethodImplOptions.InternalCall)]
        void InsertIterativeCodeAsked([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NodeKey);
        [DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall)]
        void MenuPopupAsked(bool IsCodeNode, bool IsCCBranch, bool IsMCPNode, bool IsTest1, bool IsTest2, bool IsTest3);
    }

    /// <summary>
    /// The managed events of __CCodeLibraryManager; the runtime hands each subscription to
    /// __CCodeLibraryManager_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CCodeLibraryManager), typeof(__CCodeLibraryManager_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("9FEDED08-AF61-4DDD-8CEB-2C8C5775BF5B")]
    public interface __CCodeLibraryManager_Event
    {
        event __CCodeLibraryManager_InsertIterativeCodeAskedEventHandler InsertIterativeCodeAsked;
        event __CCodeLibraryManager_MenuPopupAskedEventHandler MenuPopupAsked;
    }

    /// <summary>
    /// Receives the component's event calls and forwards each to the delegate that is set; a sink
    /// carries the delegate of one event only.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __CCodeLibraryManager_SinkHelper : __CCodeLibraryManager
    {
        /// <summary>
        /// These fields are public so that the provider can fill them. A null field makes the
        /// matching method below a no-op.
        /// </summary>
        public __CCodeLibraryManager_InsertIterativeCodeAskedEventHandler m_InsertIterativeCodeAskedDelegate;
        public __CCodeLibraryManager_MenuPopupAskedEventHandler m_MenuPopupAskedDelegate;
        /// <summary>
        /// Holds the cookie returned by Advise for this sink, which Finalize passes to Unadvise.
        /// </summary>
        public int m_dwCookie;

        internal __CCodeLibraryManager_SinkHelper()
        {
        }

        public void InsertIterativeCodeAsked(ref string NodeKey)
        {
            // If this sink has no handler for this event, the call is dropped.
            if (m_InsertIterativeCodeAskedDelegate != null)
            {
                m_InsertIterativeCodeAskedDelegate(ref NodeKey);
            }
        }

        public void MenuPopupAsked(bool IsCodeNode, bool IsCCBranch, bool IsMCPNode, bool IsTest1, bool IsTest2, bool IsTest3)
        {
            // For example, a sink that holds only an InsertIterativeCodeAsked handler ignores this
            // call.
            if (m_MenuPopupAskedDelegate != null)
            {
                m_MenuPopupAskedDelegate(IsCodeNode, IsCCBranch, IsMCPNode, IsTest1, IsTest2, IsTest3);
            }
        }
    }

    internal sealed partial class __CCodeLibraryManager_EventProvider
    {
        /// <summary>
        /// Explicit interface events route every add and remove to this class's add_ and remove_
        /// methods.
        /// </summary>
        event __CCodeLibraryManager_InsertIterativeCodeAskedEventHandler __CCodeLibraryManager_Event.InsertIterativeCodeAsked { add { add_InsertIterativeCodeAsked(value); } remove { remove_InsertIterativeCodeAsked(value); } }
        event __CCodeLibraryManager_MenuPopupAskedEventHandler __CCodeLibraryManager_Event.MenuPopupAsked { add { add_MenuPopupAsked(value); } remove { remove_MenuPopupAsked(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is let go.
        /// </summary>
        private new void Finalize()
        {
            // Locks on the provider instance, so this teardown cannot interleave with other code
            // that locks the same object.
            lock (this)
            {
                // After one full run m_ConnectionPoint is null, so a repeated call stops here.
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                // Sinks are detached one by one using their cookies, so two stored sinks mean two
                // Unadvise calls. An exception from Unadvise leaves the loop and skips the
                // release.
                foreach (__CCodeLibraryManager_SinkHelper sink in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                }
                // The connection point is released only once all sinks are unadvised, since
                // Unadvise needs it live. Nulling both fields then lets the sinks be collected.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
