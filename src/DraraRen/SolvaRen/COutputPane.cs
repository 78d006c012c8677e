namespace SolvaRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    using EnvDTE;

    // The coclass of _COutputPane that the callers create. The CLSID is not in the files, so the class
    // GUID is new. Init's ref carries no [In, Out]: Mono hands a managed stand-in null through it.

    [ComImport, Guid("EE14BB0E-5C05-47F6-99D7-C2C8C4D768E2"), CoClass(typeof(COutputPaneClass))]
    public interface COutputPane : _COutputPane
    {
    }

    [ComImport, Guid("EF2138D4-072E-497C-84AC-380687A9DC75"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class COutputPaneClass : _COutputPane, COutputPane
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809358)]
        public virtual extern void Activate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809359)]
        public virtual extern void AddLine([MarshalAs(UnmanagedType.BStr)] ref string sText, [Optional, DefaultParameterValue(false)] ref bool DontActivate);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809360)]
        public virtual extern void AddTitle([MarshalAs(UnmanagedType.BStr)] ref string sText, [Optional, DefaultParameterValue(false)] ref bool DontActivate);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809361)]
        public virtual extern void AddSpace([Optional, DefaultParameterValue(false)] ref bool DontActivate);
    }
}
