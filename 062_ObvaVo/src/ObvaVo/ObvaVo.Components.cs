// The CodeSMART 2008 (VS 2005) components that the bookmark and code flow windows create, declared
// from their callers: the members they call, with this build's own GUIDs and DispIds.
namespace ObvaVo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("F314B3D6-C03B-4E03-AA8B-DEFC66D6B0B7"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeFlow
    {
        [DispId(1610809344)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM);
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

    [ComImport, Guid("F314B3D6-C03B-4E03-AA8B-DEFC66D6B0B7"), CoClass(typeof(CCodeFlowClass))]
    public interface CCodeFlow : _CCodeFlow { }

    [ComImport, Guid("48CFD47C-1BB0-4086-B34B-1EF96015482F"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeFlowClass : _CCodeFlow, CCodeFlow
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM);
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
}
