/*
 * Declares a COM wrapper over a Visual Studio output pane. Init receives the DTE2 automation
 * object. AddLine, AddTitle and AddSpace write to the pane, each with an optional DontActivate
 * flag, alongside a separate Activate call.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("08701F15-A98B-4AF7-9B65-A18E903FC44A")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _COutputPane
    {
        /// <summary>
        /// DTEObject is passed by reference without direction attributes, which COM interop treats
        /// as in/out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(0x60010001)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Activate();
        /// <summary>
        /// DontActivate defaults to true when omitted. sText is an in/out BStr, so the callee may
        /// change the caller's string.
        /// </summary>
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddLine([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(true)] ref bool DontActivate);
        [DispId(0x60010004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddTitle([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(true)] ref bool DontActivate);
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddSpace([In, Out, Optional, DefaultParameterValue(true)] ref bool DontActivate);
    }
}
