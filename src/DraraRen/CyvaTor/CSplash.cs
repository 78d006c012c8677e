namespace CyvaTor
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The splash window of this edition's support library, with the members DraraRen declares for
    // the same library; its callers here start it with the step count and the error code, and step
    // it with a text alone. The IID and CLSID are not in the files, so the GUIDs are new.

    [ComImport, Guid("7476674D-14BA-4E31-AC5F-C73A7A953688")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CSplash
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init([In] int StepCount, [In] int ErrorCode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        void Show();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void CloseIt();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        void Inc([In, MarshalAs(UnmanagedType.BStr)] string Text, [In, Optional, DefaultParameterValue((short)1)] short Step);
    }

    [ComImport, Guid("7476674D-14BA-4E31-AC5F-C73A7A953688"), CoClass(typeof(CSplashClass))]
    public interface CSplash : _CSplash
    {
    }

    [ComImport, Guid("E204067D-90E5-479F-9F7E-EADE80E73BAB"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CSplashClass : _CSplash, CSplash
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([In] int StepCount, [In] int ErrorCode);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern void Show();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern void CloseIt();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern void Inc([In, MarshalAs(UnmanagedType.BStr)] string Text, [In, Optional, DefaultParameterValue((short)1)] short Step);
    }
}
