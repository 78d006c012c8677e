/*
 * Declares a managed wrapper for a COM class whose methods each receive a grid as an `IDispatch`
 * object (`grdX`), except `Init`, which receives a `CAppSettings` interface. All calls go straight
 * to the COM object through `InternalCall`, and every argument is passed by reference.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport()]
    [Guid("F32E0456-7DDF-4425-9C21-E4EA8AA4CF76")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CGridExSupportClass : _CGridExSupport, CGridExSupport {

        /// <summary>
        /// The settings object is marshaled as a COM interface pointer rather than through
        /// `IDispatch`, unlike the grid arguments of the other methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        public virtual extern void Init([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettingsObject);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        public virtual extern void ShowFields([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object grdX);

        /// <summary>
        /// `iTab` is a 16-bit `short`, matching a COM `Integer`, so values above 32767 cannot be
        /// passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        public virtual extern void GroupBy([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In] [Out] ref short iTab);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        public virtual extern void Sort([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object grdX);

        /// <summary>
        /// `HideCol` is optional with a declared default of true. A caller that omits it gets true,
        /// not false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        public virtual extern void GroupByThisColumn([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In] [Out] ref short ColIndex, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool HideCol);

        /// <summary>
        /// `ShowCol` mirrors `HideCol` above, also defaulting to true when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        public virtual extern void RemoveGroup([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In] [Out] ref short GroupIndex, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool ShowCol);

        /// <summary>
        /// `IsReplace` is a required `ref bool` with no default, unlike the optional flags above.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        public virtual extern void ShowFieldsForExtendedFind([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In] [Out] ref bool IsReplace);
    }
}
