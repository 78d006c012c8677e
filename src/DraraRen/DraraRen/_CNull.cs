/*
 * Declares a COM helper whose typed members each take a Variant Value and a default of one
 * specific type, and return that same type. Callers therefore get a typed result from one call
 * whatever Variant they hold.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("9C6732AD-3665-442A-90B2-4E3BE1D2E45F")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CNull
    {
        /// <summary>
        /// NVL is the untyped form: both Value and Default travel as Variants (MarshalAs Struct),
        /// and the result comes back as object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object NVL([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Default);
        /// <summary>
        /// In the typed members the default is optional. When it is omitted the caller passes true
        /// here, and zero in the numeric members that follow.
        /// </summary>
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool NVLBool([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(true)] ref bool Default);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010002)]
        byte NVLByte([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((byte) 0)] ref byte Default);
        /// <summary>
        /// Currency marshaling converts between decimal and the COM CY type, a fixed-point value
        /// with four decimal places. DecimalConstant(4, 0, 0, 0, 0) makes the omitted default zero
        /// at scale 4.
        /// </summary>
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Currency)]
        decimal NVLCur([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.Currency), DecimalConstant(4, 0, 0, 0, (uint) 0)] ref decimal Default);
        /// <summary>
        /// NVLDate is the one typed member whose Default is not optional, so every caller must
        /// supply a date.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010004)]
        System.DateTime NVLDate([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out] ref System.DateTime Default);
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double NVLDbl([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0.0)] ref double Default);
        /// <summary>
        /// NVLInt returns a 16-bit short and NVLLng a 32-bit int, following the COM Integer and
        /// Long sizes.
        /// </summary>
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short NVLInt([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((short) 0)] ref short Default);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010007)]
        int NVLLng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0)] ref int Default);
        [DispId(0x60010008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        float NVLSng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((float) 0f)] ref float Default);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60010009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string NVLStr([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Default);
    }
}
