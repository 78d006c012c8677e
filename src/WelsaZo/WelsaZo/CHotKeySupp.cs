namespace WelsaZo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual default interface of the hot key dialog: Init, then AddControl for each captioned
    /// control, then GetOption shows the dialog; Controls holds the CControl entries with their
    /// edited captions when ChangeCaption is raised. Declared from its callers (the Various parts'
    /// HotKey); the GUIDs are this declaration's own.
    /// </summary>
    // Init's and AddControl's refs carry no [In, Out] (here and on the class): a ref is in and out anyway, and
    // Mono hands nothing in through a ref marked [Out].
    [ComImport, Guid("8FCDEEE1-655D-4C98-B017-814405562450"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CHotKeySupp
    {
        [DispId(0x60030000)]
        object Controls { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 oDTE, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [MarshalAs(UnmanagedType.BStr)] ref string DesignerName);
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
    [ComImport, Guid("8FCDEEE1-655D-4C98-B017-814405562450"), CoClass(typeof(CHotKeySuppClass))]
    public interface CHotKeySupp : _CHotKeySupp, __CHotKeySupp_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CHotKeySupp; the runtime hands each
    /// subscription to __CHotKeySupp_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CHotKeySupp), typeof(__CHotKeySupp_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("5C2D8E62-7BC9-4B1B-AE6B-60C29938F953")]
    public interface __CHotKeySupp_Event
    {
        event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption;
    }

    [ComImport, Guid("2E6B7E6E-1F4C-4854-961B-1BAB10B62656"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("WelsaZo.__CHotKeySupp\0\0")]
    public class CHotKeySuppClass : _CHotKeySupp, CHotKeySupp, __CHotKeySupp_Event
    {
        [DispId(0x60030000)]
        public virtual extern object Controls { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 oDTE, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [MarshalAs(UnmanagedType.BStr)] ref string DesignerName);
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
        public int m_dwCookie;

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

    internal sealed partial class __CHotKeySupp_EventProvider
    {
        event __CHotKeySupp_ChangeCaptionEventHandler __CHotKeySupp_Event.ChangeCaption { add { add_ChangeCaption(value); } remove { remove_ChangeCaption(value); } }
    }
}
