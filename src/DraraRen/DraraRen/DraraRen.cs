/*
 * Declares managed views of COM dual interfaces so .NET code can call an existing COM component.
 * Each interface is marked ComImport with a fixed Guid, so the runtime binds it to the COM
 * interface with that IID and does not expect a managed implementation. Every method carries
 * InternalCall, meaning it has no managed body and the interop layer dispatches the call.
 * Properties appear as separate get_ and set_ methods that share one DispId. Member order within
 * each interface maps to vtable slots, so reordering or removing members would misroute
 * early-bound calls.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen
{
    /// <summary>
    /// The Guid is the IID used when casting a COM object to this interface; changing it makes the
    /// cast fail. The TypeLibType flags mark the interface as hidden, dual, non-extensible and
    /// dispatchable, so it can be called through the vtable or through IDispatch.
    /// </summary>
    [Guid("8FDBE0ED-C2A1-4ED8-BA58-A58699ECA225")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CEnvStatusBar
    {
        /// <summary>
        /// Because the interface is ComImport, C# callers may omit ref and the optional Max and
        /// Label arguments, and the declared defaults are passed instead. The DTE2 automation
        /// object is marshaled as an interface pointer.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [Optional, DefaultParameterValue(0)] ref int Max, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Label);
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Increment([In, Out] ref int Step, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Label);
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void IncrementOnly([In, Out] ref int Step);
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Clear();
    };
    /// <summary>
    /// Exposes environment queries whose results come back as plain return values rather than
    /// through ref parameters.
    /// </summary>
    [Guid("09507ED4-DBA7-4709-8261-6EC8BBD8E7D7")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CEnvironment
    {
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int IsAdministrator();
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsWin64Architecture();
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool GetOSVersion();
        /// <summary>
        /// The BSTR result is converted to a managed string by the interop marshaler.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string OS();
    };
    /// <summary>
    /// File wrapper whose Init receives the path, with Contents and PathFileName exposed as
    /// read/write COM properties.
    /// </summary>
    [Guid("CEBF4820-792A-422E-8DF8-3D24A7D02428")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CFile
    {
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string PathFileName);
        /// <summary>
        /// set_Contents and get_Contents share DispId 1745027079, so late-bound callers see them as
        /// the put and get halves of a single Contents property.
        /// </summary>
        [DispId(1745027079)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_Contents([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(1745027079)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_Contents();
        /// <summary>
        /// The PathFileName accessors likewise share DispId 1745027075.
        /// </summary>
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_PathFileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_PathFileName();
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Copy([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewFileName);
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Delete();
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Exists();
        /// <summary>
        /// For COM interface methods the bool return is marshaled as VARIANT_BOOL by default.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IdenticalWith([In, Out, MarshalAs(UnmanagedType.BStr)] ref string ReferenceFileName);
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Move([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewFileName);
    };
    [Guid("4D57DF6C-51F5-4563-A51A-24DEB20C67EE")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CFileOpenSaveDialog
    {
        /// <summary>
        /// Only Filter is required. If callers omit the rest, DefaultFilter is 1, HWndOwner is 0,
        /// the strings receive the declared defaults, and Flags is eFileOpenSaveFlag_Explorer
        /// combined with eFileOpenSaveFlag_LongNames by bitwise OR.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Filter, [Optional, DefaultParameterValue((short)1), In, Out] ref short DefaultFilter, [Optional, DefaultParameterValue(""), In, Out, MarshalAs(UnmanagedType.BStr)] ref string InitialDir, [Optional, DefaultParameterValue(""), In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [Optional, DefaultParameterValue(""), In, Out, MarshalAs(UnmanagedType.BStr)] ref string DialogTitle, [Optional, DefaultParameterValue(0), In, Out] ref int HWndOwner, [Optional, DefaultParameterValue(EFileOpenSaveFlags.eFileOpenSaveFlag_Explorer | EFileOpenSaveFlags.eFileOpenSaveFlag_LongNames), In, Out] ref EFileOpenSaveFlags Flags);
        /// <summary>
        /// CenterDialog is one property split into put and get halves under DispId 1745027084.
        /// </summary>
        [DispId(1745027084)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_CenterDialog([In, Out] ref bool p0);
        [DispId(1745027084)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool get_CenterDialog();
        /// <summary>
        /// Index defaults to 1 when omitted. Because it is In/Out, the callee can update the
        /// caller's variable between successive calls.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetNextFileName([Optional, DefaultParameterValue((short)1), In, Out] ref short Index);
        /// <summary>
        /// DialogType is passed by reference as an enum value, and the bool result is the callee's
        /// return value marshaled as VARIANT_BOOL.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool Show([In, Out] ref EDialogType DialogType);
    };
    [Guid("3D0E9B85-591F-4FA9-B40D-5BEDA654C392")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CFileVersion
    {
        /// <summary>
        /// Init takes the file name by reference; the FileName property pair below shares DispId
        /// 1745027076.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FileName();
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_FileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// CompareType defaults to eCompareType_FileVer when omitted. The comparison outcome comes
        /// back as an ECompareResult enum rather than a number.
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        ECompareResult Compare([In, Out, MarshalAs(UnmanagedType.BStr)] ref string BaseVersionAsText, [Optional, DefaultParameterValue(ECompareType.eCompareType_FileVer), In, Out] ref ECompareType CompareType);
    };
    [Guid("C5048AF5-C55A-4DF0-B13F-3A26E01F1B98")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CFormRestore
    {
        /// <summary>
        /// The return value is marshaled as a VARIANT, which the runtime converts to object.
        /// AppSettings is passed as a CAppSettings interface pointer, and CenteredByDefault
        /// defaults to true when omitted.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings, [Optional, DefaultParameterValue(true), In, Out] ref bool CenteredByDefault);
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_AppSettings([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings p0);
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CAppSettings get_AppSettings();
        /// <summary>
        /// CenteredByDefault and NeverStartMinimized are each one COM property, with get and set
        /// sharing DispIds 1745027074 and 1745027072 respectively.
        /// </summary>
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_CenteredByDefault([In, Out] ref bool p0);
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool get_CenteredByDefault();
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_NeverStartMinimized([In, Out] ref bool p0);
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool get_NeverStartMinimized();
        /// <summary>
        /// FormObject is marshaled as an IDispatch pointer, so any object exposing IDispatch can be
        /// passed; the callee may replace the reference because it is In/Out.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void GetPosition([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object FormObject);
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SavePosition([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object FormObject);
    };
    [Guid("F43DF93F-8443-4DFA-B6A0-AE56528EF6ED")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _CFormSizeConstraint
    {
        /// <summary>
        /// The window handle is declared as a 32-bit int here and in the hwnd property accessors
        /// below.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init([In, Out] ref int hwnd);
        [DispId(1745027077)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int get_hwnd();
        [DispId(1745027077)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_hwnd([In, Out] ref int p0);
        /// <summary>
        /// Each size limit (MaxHeight, MaxWidth, MinHeight, MinWidth) is a read/write property
        /// whose get and set halves share one DispId.
        /// </summary>
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_MaxHeight([In, Out] ref int p0);
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int get_MaxHeight();
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_MaxWidth([In, Out] ref int p0);
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int get_MaxWidth();
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_MinHeight([In, Out] ref int p0);
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int get_MinHeight();
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_MinWidth([In, Out] ref int p0);
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int get_MinWidth();
        /// <summary>
        /// This Release is an ordinary interface member with its own DispId, separate from IUnknown
        /// reference counting. The runtime manages that counting through the runtime callable
        /// wrapper and Marshal.ReleaseComObject.
        /// </summary>
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Release();
    };
}
