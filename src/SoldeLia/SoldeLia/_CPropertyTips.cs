namespace SoldeLia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual interface: DispIds must match the component's type library, and the member order here
    /// must stay as declared for vtable calls. The ref arguments carry no [In, Out] (here and on the
    /// class): a ref is in and out anyway, and Mono hands nothing in through a ref marked [Out].
    /// </summary>
    [ComImport, Guid("69E22E77-44B8-4E9A-AA84-1B2BD3E1CB4B"), TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface _CPropertyTips
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020001)]
        bool Visible();
        /// <summary>
        /// All three arguments are passed by reference and may be written back by the component;
        /// hMainWnd carries a window handle as a 32-bit int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 VBEObject, ref int hMainWnd);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020003)]
        void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        void RemoveItems();
        /// <summary>
        /// String2 is optional on the COM side, but callers must still pass a ref variable in C#.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020005)]
        void AddItem([MarshalAs(UnmanagedType.BStr)] ref string String1, [MarshalAs(UnmanagedType.BStr), Optional] ref string String2);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020006)]
        void ShowTipWindow(ref int X, ref int Y);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020007)]
        void HideTipWindow();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020008)]
        void StartTimer();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020009)]
        void StopTimer();
        /// <summary>
        /// The interval unit is set by the component and is not stated here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000a)]
        void SetTimerInterval(ref int iInterval);
    }
}
