/*
 * Wraps a COM component whose methods have no managed body. The runtime routes each call to the
 * registered object with this class Guid, matching members by the DispIds shared with
 * _CPropertyTips. Callers fill a list of tips with RemoveItems and AddItem, show or hide a tip
 * window at a position, and run a timer with an adjustable interval. The component reports back
 * through the __CPropertyTips event interface.
 */
namespace SoldeLia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ComSourceInterfaces("SoldeLia.__CPropertyTips\0\0"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("D14D4AA6-5B76-4E0D-A4F6-754716F85E74")]
    public partial class CPropertyTipsClass : _CPropertyTips, CPropertyTips, __CPropertyTips_Event
    {
        /// <summary>
        /// Visible is a method and not a property, so callers must invoke it to read the window
        /// state.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020001)]
        public virtual extern bool Visible();
        /// <summary>
        /// Both objects cross as interface pointers, and every argument is passed by ref, so
        /// callers need assignable variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 VBEObject, ref int hMainWnd);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020003)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        public virtual extern void RemoveItems();
        /// <summary>
        /// String2 is marked Optional, but C# still needs a variable for a ref argument, so pass
        /// one even when it is empty.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020005)]
        public virtual extern void AddItem([MarshalAs(UnmanagedType.BStr)] ref string String1, [MarshalAs(UnmanagedType.BStr), Optional] ref string String2);
        /// <summary>
        /// X and Y are passed by ref, so the component can write new values back into the caller's
        /// variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020006)]
        public virtual extern void ShowTipWindow(ref int X, ref int Y);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020007)]
        public virtual extern void HideTipWindow();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020008)]
        public virtual extern void StartTimer();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020009)]
        public virtual extern void StopTimer();
        /// <summary>
        /// The interval travels by ref like the other scalars and may be written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000a)]
        public virtual extern void SetTimerInterval(ref int iInterval);
    }
}
