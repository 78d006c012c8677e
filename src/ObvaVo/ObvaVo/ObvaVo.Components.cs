// The CodeSMART 2008 (VS 2005) components that the bookmark and code flow windows create, declared
// from their callers: the members they call, with this build's own GUIDs and DispIds.
namespace ObvaVo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Same six members in the same order as the DalroTo code flow, but with its own interface GUID
    /// and CyvaTor settings types in Init. A cast to this _CCodeFlow queries for this GUID, not the
    /// DalroTo one.
    /// </summary>
    [ComImport, Guid("F314B3D6-C03B-4E03-AA8B-DEFC66D6B0B7"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeFlow
    {
        /// <summary>
        /// AppSettingsObject_HKCU and AppSettingsObject_HKLM come in that order, both by reference.
        /// Swapping them at a call site still compiles, as they share one type.
        /// </summary>
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM);
        [DispId(1610809345)]
        void Create();
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(1610809347)]
        void ShowWindow();
        [DispId(1610809348)]
        void Shutdown();
        [DispId(1610809349)]
        void Parse();
    }

    /// <summary>
    /// Shares _CCodeFlow's GUID, and its CoClass attribute makes new CCodeFlow() create a
    /// CCodeFlowClass with the class ID below.
    /// </summary>
    [ComImport, Guid("F314B3D6-C03B-4E03-AA8B-DEFC66D6B0B7"), CoClass(typeof(CCodeFlowClass))]
    public interface CCodeFlow : _CCodeFlow { }

    /// <summary>
    /// The class ID differs from the DalroTo code flow's, so each build's component is created from
    /// its own class ID.
    /// </summary>
    [ComImport, Guid("48CFD47C-1BB0-4086-B34B-1EF96015482F"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeFlowClass : _CCodeFlow, CCodeFlow
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void Create();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void ShowWindow();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void Parse();
    }

    /// <summary>
    /// The bookmark component's Init takes a single CyvaTor settings object, unlike the two that
    /// the code flow and browser Init take.
    /// </summary>
    [ComImport, Guid("D8CEAF00-EC38-44AD-9AD0-6C7FE77BC6B1"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBookmark
    {
        [DispId(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject);
        /// <summary>
        /// Omitting FromCodeWindow in C# passes false, the default that the [Optional] attribute
        /// leaves the compiler.
        /// </summary>
        [DispId(1610809345)]
        void InsertCSBookmarks([In, Optional] bool FromCodeWindow);
        /// <summary>
        /// RemoveCSBookmarks takes the same optional flag, with the same false when left out.
        /// </summary>
        [DispId(1610809346)]
        void RemoveCSBookmarks([In, Optional] bool FromCodeWindow);
        [DispId(1610809347)]
        void InsertBookmark();
    }

    [ComImport, Guid("D8CEAF00-EC38-44AD-9AD0-6C7FE77BC6B1"), CoClass(typeof(CBookmarkClass))]
    public interface CBookmark : _CBookmark { }

    /// <summary>
    /// ClassInterfaceType.None keeps the runtime from generating a class interface. No source
    /// interface is named, so this class has no events.
    /// </summary>
    [ComImport, Guid("067DF6BC-3A73-4B96-B534-5951D7C7C8D5"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CBookmarkClass : _CBookmark, CBookmark
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void InsertCSBookmarks([In, Optional] bool FromCodeWindow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void RemoveCSBookmarks([In, Optional] bool FromCodeWindow);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void InsertBookmark();
    }
}
