namespace CytaTra
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual default interface of the hot key dialog: Init, then AddControl for each captioned
    /// control, then GetOption shows the dialog; Controls holds the CControl entries with their
    /// edited captions when ChangeCaption is raised. Declared from its callers (the Various parts'
    /// HotKey); the GUIDs are this declaration's own.
    /// </summary>
    [ComImport, Guid("8A2B60AD-C8AC-49E5-8F3A-E390BAD5A329"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CHotKeySupp
    {
        [DispId(0x60030000)]
        object Controls { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [MarshalAs(UnmanagedType.BStr)] ref string DesignerName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void AddControl([MarshalAs(UnmanagedType.Interface)] ref CControl Control);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        bool GetOption();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        void Shutdown();
    }

    /// <summary>
    /// The coclass interface that callers declare and create (New CHotKeySupp): the default
    /// interface joined with the events of __CHotKeySupp.
    /// </summary>
    [ComImport, Guid("8A2B60AD-C8AC-49E5-8F3A-E390BAD5A329"), CoClass(typeof(CHotKeySuppClass))]
    public interface CHotKeySupp : _CHotKeySupp, __CHotKeySupp_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CHotKeySupp; the runtime hands each
    /// subscription to __CHotKeySupp_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CHotKeySupp), typeof(__CHotKeySupp_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("E7490970-83A6-464D-A334-F03B75468135")]
    public interface __CHotKeySupp_Event
    {
        event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption;
    }

    [ComImport, Guid("A7556751-F83E-429C-950A-177894407D73"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("CytaTra.__CHotKeySupp\0\0")]
    public class CHotKeySuppClass : _CHotKeySupp, CHotKeySupp, __CHotKeySupp_Event
    {
        [DispId(0x60030000)]
        public virtual extern object Controls { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [MarshalAs(UnmanagedType.BStr)] ref string DesignerName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern void AddControl([MarshalAs(UnmanagedType.Interface)] ref CControl Control);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern bool GetOption();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern void Shutdown();
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption;
    }

    /// <summary>
    /// Receives the component's ChangeCaption call and forwards it to the delegate that is set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __CHotKeySupp_SinkHelper : __CHotKeySupp
    {
        public __CHotKeySupp_ChangeCaptionEventHandler m_ChangeCaptionDelegate;

        internal __CHotKeySupp_SinkHelper()
        {
        }

        public void ChangeCaption()
        {
            if (m_ChangeCaptionDelegate != null)
            {
                m_ChangeCaptionDelegate();
            }
        }
    }

    /// <summary>
    /// Advises one sink per handler on the __CHotKeySupp connection point.
    /// </summary>
    internal sealed class __CHotKeySupp_EventProvider : WelsaZo.ConnectionPointEventProvider, __CHotKeySupp_Event
    {
        public __CHotKeySupp_EventProvider(object container) : base(container, typeof(__CHotKeySupp).GUID)
        {
        }

        public event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption
        {
            add { Advise(new __CHotKeySupp_SinkHelper { m_ChangeCaptionDelegate = value }, value); }
            remove { Unadvise(value); }
        }
    }
}
