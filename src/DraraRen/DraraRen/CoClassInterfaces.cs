/*
 * Declares the COM interop surface for a set of components. Each empty coclass interface carries
 * its default interface's IID, and its CoClass attribute lets C# code write new CFoo() to activate
 * the matching CFooClass object. Two of these interfaces also inherit an event interface. A
 * ComEventInterface attribute links that event interface to a provider class, whose explicit event
 * accessors forward to add_/remove_ methods and whose finalizer disconnects whatever sinks remain.
 * Partial declarations add the engine's Suspended property and the extern event members to the
 * classes and interfaces defined alongside them.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Default interface of CProjectItemClass, with the one member its callers use, as that class
    /// declares it (the same DispId and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("7D43650D-2815-4996-BB1B-389051AFC701")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CProjectItem
    {
        /// <summary>
        /// The component's dispatch table finds this call by its DispId, so the number must not
        /// change. Both arguments are in/out references, and the callee may replace what the
        /// caller's variables point to.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        bool IsExceptedProjectItem([In][Out][MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX, [In][Out][MarshalAs(UnmanagedType.Interface)] ref CAppSettings oApp);
    }

    /// <summary>
    /// The GUID here and the interface it inherits make up the whole contract; a wrong coclass type
    /// in CoClass would make new CBrowseForFolder() create the wrong object.
    /// </summary>
    [ComImport, Guid("D3B9D377-F2FD-4A8F-9472-2FCD0F87D42E"), CoClass(typeof(CBrowseForFolderClass))]
    public interface CBrowseForFolder : _CBrowseForFolder
    {
    }

    [ComImport, Guid("AC3CB906-242E-41E7-AE79-54306D977EF6"), CoClass(typeof(CBrowseForFolderExClass))]
    public interface CBrowseForFolderEx : _CBrowseForFolderEx
    {
    }

    /// <summary>
    /// Adding IEnumerable lets callers run foreach over the collection through the COM enumerator
    /// instead of indexing it.
    /// </summary>
    [ComImport, Guid("EC44133D-BA29-44CA-9C0A-266D016D8F4A"), CoClass(typeof(CCodeElsClass))]
    public interface CCodeEls : _CCodeEls, System.Collections.IEnumerable
    {
    }

    /// <summary>
    /// Inheriting __CCodeEngine_Event lets handlers be attached directly on a CCodeEngine variable.
    /// The interop layer then routes those handlers through __CCodeEngine_EventProvider.
    /// </summary>
    [ComImport, Guid("6EC0C754-EFC2-425F-B143-60ACB92A3ADA"), CoClass(typeof(CCodeEngineClass))]
    public interface CCodeEngine : _CCodeEngine, __CCodeEngine_Event
    {
    }

    [ComImport, Guid("CA7A15D5-67CC-4692-A973-9C10C3A96105"), CoClass(typeof(CCodeWndHandlerClass))]
    public interface CCodeWndHandler : _CCodeWndHandler, __CCodeWndHandler_Event
    {
    }

    /// <summary>
    /// This GUID equals the IID of _CDTESupport, following the same pattern as CDlgOpenHelp,
    /// CDlgSaveAs and CProjectItem.
    /// </summary>
    [ComImport, Guid("F531B7BA-8782-449A-82D7-CA1CFC12D9EC"), CoClass(typeof(CDTESupportClass))]
    public interface CDTESupport : _CDTESupport
    {
    }

    [ComImport, Guid("9095DF03-ADD5-4849-BF61-06E7B2660DC0"), CoClass(typeof(CDlgOpenHelpClass))]
    public interface CDlgOpenHelp : _CDlgOpenHelp
    {
    }

    [ComImport, Guid("57FD770A-D8E1-4322-8A7F-C032771D5EC4"), CoClass(typeof(CDlgSaveAsClass))]
    public interface CDlgSaveAs : _CDlgSaveAs
    {
    }

    [ComImport, Guid("09507ED4-DBA7-4709-8261-6EC8BBD8E7D7"), CoClass(typeof(CEnvironmentClass))]
    public interface CEnvironment : _CEnvironment
    {
    }

    [ComImport, Guid("CEBF4820-792A-422E-8DF8-3D24A7D02428"), CoClass(typeof(CFileClass))]
    public interface CFile : _CFile
    {
    }

    [ComImport, Guid("4D57DF6C-51F5-4563-A51A-24DEB20C67EE"), CoClass(typeof(CFileOpenSaveDialogClass))]
    public interface CFileOpenSaveDialog : _CFileOpenSaveDialog
    {
    }

    [ComImport, Guid("3D0E9B85-591F-4FA9-B40D-5BEDA654C392"), CoClass(typeof(CFileVersionClass))]
    public interface CFileVersion : _CFileVersion
    {
    }

    [ComImport, Guid("C5048AF5-C55A-4DF0-B13F-3A26E01F1B98"), CoClass(typeof(CFormRestoreClass))]
    public interface CFormRestore : _CFormRestore
    {
    }

    /// <summary>
    /// Also inherits _ISubclass, so a size constraint can be used wherever the subclass interface
    /// is expected.
    /// </summary>
    [ComImport, Guid("F43DF93F-8443-4DFA-B6A0-AE56528EF6ED"), CoClass(typeof(CFormSizeConstraintClass))]
    public interface CFormSizeConstraint : _CFormSizeConstraint, _ISubclass
    {
    }

    [ComImport, Guid("7D4D6B97-F363-43D7-BF61-931A04F6C44D"), CoClass(typeof(CGridExSupportClass))]
    public interface CGridExSupport : _CGridExSupport
    {
    }

    [ComImport, Guid("CEB2104C-65AE-48C8-8389-FB682C5A6553"), CoClass(typeof(CHtmlHelpClass))]
    public interface CHtmlHelp : _CHtmlHelp
    {
    }

    [ComImport, Guid("27869008-16E5-4A97-97D4-DAE8F0FC5D97"), CoClass(typeof(CMCPBuffersClass))]
    public interface CMCPBuffers : _CMCPBuffers
    {
    }

    [ComImport, Guid("1F3A8EF0-1D76-4B72-874A-128D0FA9A64B"), CoClass(typeof(CMultiMonitorsClass))]
    public interface CMultiMonitors : _CMultiMonitors
    {
    }

    [ComImport, Guid("9C6732AD-3665-442A-90B2-4E3BE1D2E45F"), CoClass(typeof(CNullClass))]
    public interface CNull : _CNull
    {
    }

    /// <summary>
    /// As with CCodeEls, IEnumerable allows foreach over the open documents.
    /// </summary>
    [ComImport, Guid("667921D7-41F3-46CF-BB45-249A9FDD2431"), CoClass(typeof(COpenDocumentsClass))]
    public interface COpenDocuments : _COpenDocuments, System.Collections.IEnumerable
    {
    }

    [ComImport, Guid("08701F15-A98B-4AF7-9B65-A18E903FC44A"), CoClass(typeof(COutputPaneClass))]
    public interface COutputPane : _COutputPane
    {
    }

    /// <summary>
    /// Shares its GUID with _CProjectItem above, so that IID has to stay the same in both places.
    /// </summary>
    [ComImport, Guid("7D43650D-2815-4996-BB1B-389051AFC701"), CoClass(typeof(CProjectItemClass))]
    public interface CProjectItem : _CProjectItem
    {
    }

    [ComImport, Guid("5120B754-5726-4C34-BE86-BE0B106DA7CB"), CoClass(typeof(CSmartComboBoxClass))]
    public interface CSmartComboBox : _CSmartComboBox
    {
    }

    [ComImport, Guid("5E4E43C0-4530-47C8-BC9F-993B38208A82"), CoClass(typeof(CSysMetricsClass))]
    public interface CSysMetrics : _CSysMetrics
    {
    }

    [ComImport, Guid("03DA69DE-54F7-4ED6-B1E8-0623C8228753"), CoClass(typeof(CSystemFontsClass))]
    public interface CSystemFonts : _CSystemFonts
    {
    }

    [ComImport, Guid("EAF3CC53-E47A-42F9-98C6-46ED1B34D216"), CoClass(typeof(CTempFileClass))]
    public interface CTempFile : _CTempFile
    {
    }

    [ComImport, Guid("0700D40C-450D-4021-9D6F-C73AB1247F11"), CoClass(typeof(CUndoContextClass))]
    public interface CUndoContext : _CUndoContext
    {
    }

    [ComImport, Guid("CC96C027-0FD8-42D1-8B38-EEE11A444333"), CoClass(typeof(ISubclassClass))]
    public interface ISubclass : _ISubclass
    {
    }

    /// <summary>
    /// Names __CCodeEngine as the source interface and the provider type the runtime creates to
    /// connect handlers. ComVisible(false) keeps this managed-only interface out of COM exports.
    /// </summary>
    [ComEventInterface(typeof(__CCodeEngine), typeof(__CCodeEngine_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCodeEngine_Event
    {
        /// <summary>
        /// Each event's delegate type fixes the signature a handler must have.
        /// </summary>
        event __CCodeEngine_DocumentRefreshedEventHandler DocumentRefreshed;
        event __CCodeEngine_ElementAddedEventHandler ElementAdded;
        event __CCodeEngine_ElementChangedEventHandler ElementChanged;
        event __CCodeEngine_ElementRemovedEventHandler ElementRemoved;
    }

    /// <summary>
    /// Suspended, which the callers set around bulk edits, as the engine interface of the same
    /// library declares it (CyvaTor.CCodeEngine___v0 to ___v5).
    /// </summary>
    public partial interface _CCodeEngine
    {
        /// <summary>
        /// This DispId must equal the one on CCodeEngineClass.Suspended below, or calls through the
        /// interface and calls through the class would reach different members.
        /// </summary>
        [DispId(1745027100)]
        bool Suspended { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
    }

    public partial class CCodeEngineClass
    {
        /// <summary>
        /// Same DispId as the interface declaration above.
        /// </summary>
        [DispId(1745027100)]
        public virtual extern bool Suspended { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// The method: target places InternalCall on the generated add and remove accessors, so
        /// subscribing goes through the runtime and not through a managed body.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_DocumentRefreshedEventHandler DocumentRefreshed;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_ElementAddedEventHandler ElementAdded;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_ElementChangedEventHandler ElementChanged;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_ElementRemovedEventHandler ElementRemoved;
    }

    internal sealed partial class __CCodeEngine_EventProvider
    {
        /// <summary>
        /// Explicit implementations forward each subscription to the provider's add_ and remove_
        /// methods for the matching event.
        /// </summary>
        event __CCodeEngine_DocumentRefreshedEventHandler __CCodeEngine_Event.DocumentRefreshed { add { add_DocumentRefreshed(value); } remove { remove_DocumentRefreshed(value); } }
        event __CCodeEngine_ElementAddedEventHandler __CCodeEngine_Event.ElementAdded { add { add_ElementAdded(value); } remove { remove_ElementAdded(value); } }
        event __CCodeEngine_ElementChangedEventHandler __CCodeEngine_Event.ElementChanged { add { add_ElementChanged(value); } remove { remove_ElementChanged(value); } }
        event __CCodeEngine_ElementRemovedEventHandler __CCodeEngine_Event.ElementRemoved { add { add_ElementRemoved(value); } remove { remove_ElementRemoved(value); } }

        /// <summary>
        /// The Finalize that Dispose runs: unadvises every sink still connected and lets the
        /// connection point go, as removing the last handler does. It may run on the finalizer
        /// thread, where an exception would end the process, so a failing Unadvise is dropped.
        /// </summary>
        ~__CCodeEngine_EventProvider()
        {
            // Locks the provider instance so the teardown and the field reset below act as one
            // step for any other code that locks the same object.
            lock (this)
            {
                // A null connection point means nothing is connected or cleanup has already run,
                // so a repeated finalization does nothing.
                if (m_ConnectionPoint == null)
                    return;
                try
                {
                    // Each sink is disconnected using the cookie it holds. An exception from any
                    // Unadvise skips the remaining sinks and the release below, and is then
                    // caught.
                    foreach (__CCodeEngine_SinkHelper sink in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    // Releases this wrapper's reference to the connection point.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
                catch (System.Exception)
                {
                }
                // Both fields are cleared even after a caught exception, so a later call returns
                // at the null check.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// Event counterpart for the window handler, linked to __CCodeWndHandler_EventProvider in the
    /// same way as the engine's.
    /// </summary>
    [ComEventInterface(typeof(__CCodeWndHandler), typeof(__CCodeWndHandler_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCodeWndHandler_Event
    {
        /// <summary>
        /// Two message events; the Ex variant has its own delegate type and therefore its own
        /// handler signature.
        /// </summary>
        event __CCodeWndHandler_CodeWindowMessageEventHandler CodeWindowMessage;
        event __CCodeWndHandler_CodeWindowMessageExEventHandler CodeWindowMessageEx;
    }

    public partial class CCodeWndHandlerClass
    {
        /// <summary>
        /// Extern event members on the class, with InternalCall on their accessors as for the
        /// engine events.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeWndHandler_CodeWindowMessageEventHandler CodeWindowMessage;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeWndHandler_CodeWindowMessageExEventHandler CodeWindowMessageEx;
    }

    internal sealed partial class __CCodeWndHandler_EventProvider
    {
        /// <summary>
        /// Forwards subscriptions to the provider's add_ and remove_ methods.
        /// </summary>
        event __CCodeWndHandler_CodeWindowMessageEventHandler __CCodeWndHandler_Event.CodeWindowMessage { add { add_CodeWindowMessage(value); } remove { remove_CodeWindowMessage(value); } }
        event __CCodeWndHandler_CodeWindowMessageExEventHandler __CCodeWndHandler_Event.CodeWindowMessageEx { add { add_CodeWindowMessageEx(value); } remove { remove_CodeWindowMessageEx(value); } }

        /// <summary>
        /// The Finalize that Dispose runs: unadvises every sink still connected and lets the
        /// connection point go, as removing the last handler does. It may run on the finalizer
        /// thread, where an exception would end the process, so a failing Unadvise is dropped.
        /// </summary>
        ~__CCodeWndHandler_EventProvider()
        {
            // Same lock, null check and teardown as the engine provider's finalizer.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                try
                {
                    // Uses each sink's cookie to disconnect it; the first failure ends the loop.
                    foreach (__CCodeWndHandler_SinkHelper sink in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
                catch (System.Exception)
                {
                }
                // Clearing both fields makes any repeated run return early.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
