/*
 * Declares a managed wrapper for a COM class whose methods each take a VARIANT `Value` and a
 * `Default` by reference. The untyped `NVL` returns a VARIANT; each typed variant returns its own
 * type. Most typed variants make `Default` optional with a declared default; `NVLDate` does not.
 * Which of the two inputs shapes the result is decided by the COM object, since every member
 * forwards to it through `InternalCall`.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport()]
    [Guid("51D6F447-8EDD-4C4F-9AAE-895223A8B045")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CNullClass : _CNull, CNull {

        /// <summary>
        /// `Value`, `Default` and the result are all VARIANTs, carried as managed `object` through
        /// `MarshalAs(Struct)`.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object NVL([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Default);

        /// <summary>
        /// `Default` is optional and defaults to false when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        public virtual extern bool NVLBool([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool Default);

        /// <summary>
        /// The default here is byte 0, cast explicitly so the attribute's constant matches the
        /// parameter type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        public virtual extern byte NVLByte([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue((byte)0)] ref byte Default);

        /// <summary>
        /// The Currency type is a 64-bit integer scaled by 10,000. The `DecimalConstant` arguments
        /// (4, 0, 0, 0, 0) mean scale 4, sign 0 and all magnitude words 0, so the default is
        /// 0.0000.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        [return: MarshalAs(UnmanagedType.Currency)]
        public virtual extern decimal NVLCur([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [MarshalAs(UnmanagedType.Currency)] [DecimalConstant(4, 0, 0u, 0u, 0u)] ref decimal Default);

        /// <summary>
        /// `NVLDate` is the only typed variant with no `Optional` attribute, so callers must always
        /// supply a `DateTime` default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        public virtual extern System.DateTime NVLDate([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] ref System.DateTime Default);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809369)]
        public virtual extern double NVLDbl([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue(0d)] ref double Default);

        /// <summary>
        /// `NVLInt` returns a 16-bit `short` and `NVLLng` a 32-bit `int`, matching COM `Integer`
        /// and `Long`.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        public virtual extern short NVLInt([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue((short)0)] ref short Default);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        public virtual extern int NVLLng([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue(0)] ref int Default);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809372)]
        public virtual extern float NVLSng([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue(0f)] ref float Default);

        /// <summary>
        /// The result and `Default` are both marshaled as BSTRs, and `Default` is optional.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809373)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string NVLStr([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Value, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string Default);
    }
}
