/*
 * Declares COM interop interfaces through which .NET code calls objects described by a COM type
 * library. The objects cover window size limits, grid field, group and sort actions, print
 * preview, HTML help, buffers held in a DAO database, monitor lookup, typed defaulting of VARIANT
 * values, a collection of open EnvDTE project items and an output pane. Each interface has a fixed
 * GUID and no code, and the runtime routes every call to the COM object through these
 * declarations. Several interfaces begin with an Init method that receives a handle, settings
 * object, file name or DTE object.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using EnvDTE;

namespace SolvaRen
{
  /// <summary>
  /// The GUID must equal the interface ID in the type library, or casting a COM object to this
  /// interface fails. With no InterfaceType attribute the interface is called through its dual
  /// vtable, so declaration order is slot order. The mixed get/set ordering below must stay as it
  /// is, and new members can go only at the end.
  /// </summary>
  [Guid("509E7BF7-24B5-4ED1-B4D4-0285586B00C3")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CFormSizeConstraint
  {
    /// <summary>
    /// The handle travels as a 32-bit int by reference. Because it is [In, Out], whatever the COM
    /// side writes to it is copied back to the caller's variable.
    /// </summary>
    [DispId(1610809358)]
    void Init([In, Out] ref int hwnd);

    /// <summary>
    /// A get_ and set_ pair sharing one DispId forms a single COM property, so late-bound callers
    /// see hwnd while C# callers use these two methods by name.
    /// </summary>
    [DispId(1745027085)]
    int get_hwnd();

    [DispId(1745027085)]
    void set_hwnd([In, Out] ref int p0);

    [DispId(1745027084)]
    void set_MaxHeight([In, Out] ref int p0);

    [DispId(1745027084)]
    int get_MaxHeight();

    [DispId(1745027083)]
    void set_MaxWidth([In, Out] ref int p0);

    [DispId(1745027083)]
    int get_MaxWidth();

    [DispId(1745027082)]
    void set_MinHeight([In, Out] ref int p0);

    [DispId(1745027082)]
    int get_MinHeight();

    [DispId(1745027081)]
    void set_MinWidth([In, Out] ref int p0);

    [DispId(1745027081)]
    int get_MinWidth();

    /// <summary>
    /// Release is a method of this COM interface, reached through its own slot. It is separate from
    /// the IUnknown reference count that Marshal.ReleaseComObject lowers.
    /// </summary>
    [DispId(1610809359)]
    void Release();
  }

  [Guid("42B9895A-13B7-456A-998B-6F536441FF1D")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CGridExPPreview
  {
    /// <summary>
    /// The grid is passed as IDispatch, so any late-bindable object can be handed in as object.
    /// Both arguments are [In, Out], so changes made by the COM side reach the caller's variables.
    /// </summary>
    [DispId(1610809346)]
    void RunPrintPreview([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExObject, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title);
  }

  /// <summary>
  /// FNonExtensible tells late-bound clients that only the members listed here exist on the object.
  /// </summary>
  [Guid("E07D2FCD-813F-466B-AC4D-920A1A4DE154")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CGridExSupport
  {
    [DispId(1610809356)]
    void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettingsObject);

    [DispId(1610809357)]
    void ShowFields([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX);

    [DispId(1610809358)]
    void GroupBy([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short iTab);

    [DispId(1610809359)]
    void Sort([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX);

    /// <summary>
    /// HideCol is true when the argument is left out. ColIndex is a 16-bit short, so only values up
    /// to 32767 can be passed.
    /// </summary>
    [DispId(1610809360)]
    void GroupByThisColumn([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short ColIndex, [In, Out, Optional, DefaultParameterValue(true)] ref bool HideCol);

    [DispId(1610809361)]
    void RemoveGroup([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short GroupIndex, [In, Out, Optional, DefaultParameterValue(true)] ref bool ShowCol);

    /// <summary>
    /// bool arguments cross as VARIANT_BOOL, in which true is -1 and false is 0.
    /// </summary>
    [DispId(1610809362)]
    void ShowFieldsForExtendedFind([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref bool IsReplace);
  }

  [Guid("F64BEE3F-9249-4A9C-A4F6-BAA57FC2E98B")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CHtmlHelp
  {
    /// <summary>
    /// Init takes a BStr file name of the same kind that the FileName property sets and reads.
    /// </summary>
    [DispId(1610809365)]
    void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);

    [DispId(1745027092)]
    void set_CallerHWnd([In, Out] ref int p0);

    [DispId(1745027092)]
    int get_CallerHWnd();

    [DispId(1745027091)]
    void set_FileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

    [DispId(1745027091)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string get_FileName();

    [DispId(1745027090)]
    void set_WindowName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

    [DispId(1745027090)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string get_WindowName();

    [DispId(1610809366)]
    void ShowContents();

    [DispId(1610809367)]
    void ShowIndex();

    [DispId(1610809368)]
    void ShowTopic([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Topic);

    [DispId(1610809370)]
    void Shutdown();
  }

  [Guid("DE6BBEF9-8365-4AB1-9F4D-9E962C958386")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CMCPBuffers
  {
    /// <summary>
    /// A plain ref without [In, Out] attributes still marshals both ways, so Index may come back
    /// changed.
    /// </summary>
    [DispId(1610809348)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string GetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index);

    /// <summary>
    /// Code is marked [In] only, so anything the COM side does to it is not copied back. The result
    /// is a VARIANT surfaced as object.
    /// </summary>
    [DispId(1610809349)]
    [return: MarshalAs(UnmanagedType.Struct)]
    object LetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index, [In, MarshalAs(UnmanagedType.BStr)] ref string Code);
  }

  [Guid("8060806C-6A28-49E9-B8D6-BC3233FBE8DD")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CMultiMonitors
  {
    /// <summary>
    /// With no matching set_ method, MonitorForWindow is a read-only indexed property on the COM
    /// side. Here it is reached as a method that takes the window handle by value.
    /// </summary>
    [DispId(1745027103)]
    [return: MarshalAs(UnmanagedType.Interface)]
    CMultiMonitor get_MonitorForWindow([In] int hwnd);

    [DispId(1745027096)]
    [return: MarshalAs(UnmanagedType.Interface)]
    CMultiMonitor get_Monitor([In] int Index);

    [DispId(1610809379)]
    void Refresh();

    /// <summary>
    /// The monitor that holds the screen point (x, y); the DispId is new, no file gives it.
    /// </summary>
    [DispId(1610809380)]
    [return: MarshalAs(UnmanagedType.Interface)]
    CMultiMonitor MonitorForPoint([In] int x, [In] int y);
  }

  [Guid("8D6F87FC-D005-4069-9109-AF9A0196468A")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CNull
  {
    /// <summary>
    /// Value and Default travel as VARIANTs, so null, DBNull and any boxed value can be passed, and
    /// the result comes back as object.
    /// </summary>
    [DispId(1610809364)]
    [return: MarshalAs(UnmanagedType.Struct)]
    object NVL([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Default);

    /// <summary>
    /// Each typed variant returns the type of its Default. When Default is omitted, the optional
    /// ones pass that type's zero, false or empty string; for example, NVLInt(v) sends 0.
    /// </summary>
    [DispId(1610809365)]
    bool NVLBool([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(false)] ref bool Default);

    [DispId(1610809366)]
    byte NVLByte([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((byte)0)] ref byte Default);

    /// <summary>
    /// DecimalConstant(4, 0, 0, 0, 0) encodes zero at scale 4, that is 0.0000. Currency marshaling
    /// carries the value as a 64-bit number with a fixed four decimal places.
    /// </summary>
    [DispId(1610809367)]
    [return: MarshalAs(UnmanagedType.Currency)]
    decimal NVLCur([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.Currency), DecimalConstant((byte)4, (byte)0, 0u, 0u, 0u)] ref decimal Default);

    /// <summary>
    /// Unlike its siblings, NVLDate has no optional Default, so every call must supply a date.
    /// </summary>
    [DispId(1610809368)]
    DateTime NVLDate([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out] ref DateTime Default);

    [DispId(1610809369)]
    double NVLDbl([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0.0)] ref double Default);

    [DispId(1610809370)]
    short NVLInt([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((short)0)] ref short Default);

    [DispId(1610809371)]
    int NVLLng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0)] ref int Default);

    [DispId(1610809372)]
    float NVLSng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0f)] ref float Default);

    [DispId(1610809373)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string NVLStr([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Default);
  }

  /// <summary>
  /// Deriving from IEnumerable lets a C# foreach loop walk the collection through the GetEnumerator
  /// declared below.
  /// </summary>
  [Guid("986B1AB9-DF70-4983-B5D5-812023AD81E9")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _COpenDocuments : IEnumerable
  {
    /// <summary>
    /// When Key is omitted, the runtime passes a missing-argument VARIANT in its place. Item has no
    /// In or Out attribute, so its ref marshals both ways.
    /// </summary>
    [DispId(1610809360), MethodImpl(MethodImplOptions.InternalCall)]
    void Add([MarshalAs(UnmanagedType.Interface)] ref ProjectItem Item, [Optional, MarshalAs(UnmanagedType.Struct)] ref object Key);

    /// <summary>
    /// Index is a VARIANT, so which index types are accepted is decided by the COM collection.
    /// </summary>
    [DispId(1610809361), MethodImpl(MethodImplOptions.InternalCall)]
    void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

    [DispId(1610809362), MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.Interface)]
    ProjectItem Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

    [DispId(1610809363), MethodImpl(MethodImplOptions.InternalCall)]
    void Clear();

    /// <summary>
    /// Count is declared as a real property rather than a get_ method, so it reads as Count in C#.
    /// </summary>
    [DispId(1610809359)]
    int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }

    /// <summary>
    /// DispId -4 is the standard COM enumerator slot. The custom marshaler wraps the returned
    /// IEnumVARIANT as a .NET IEnumerator, and new hides the inherited IEnumerable.GetEnumerator so
    /// this declaration is the one called.
    /// </summary>
    [DispId(-4), MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    new IEnumerator GetEnumerator();

    /// <summary>
    /// OperationName is the empty string when the argument is left out.
    /// </summary>
    [DispId(1610809364), MethodImpl(MethodImplOptions.InternalCall)]
    void Show([Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string OperationName);
  }

  [Guid("EE14BB0E-5C05-47F6-99D7-C2C8C4D768E2")]
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _COutputPane
  {
    /// <summary>
    /// Init receives the EnvDTE DTE automation object by reference as an interface pointer.
    /// </summary>
    [DispId(1610809357), MethodImpl(MethodImplOptions.InternalCall)]
    void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);

    [DispId(1610809358), MethodImpl(MethodImplOptions.InternalCall)]
    void Activate();

    /// <summary>
    /// In AddLine, AddTitle and AddSpace, DontActivate is false unless the caller passes true.
    /// </summary>
    [DispId(1610809359), MethodImpl(MethodImplOptions.InternalCall)]
    void AddLine([MarshalAs(UnmanagedType.BStr)] ref string sText, [Optional, DefaultParameterValue(false)] ref bool DontActivate);

    [DispId(1610809360), MethodImpl(MethodImplOptions.InternalCall)]
    void AddTitle([MarshalAs(UnmanagedType.BStr)] ref string sText, [Optional, DefaultParameterValue(false)] ref bool DontActivate);

    [DispId(1610809361), MethodImpl(MethodImplOptions.InternalCall)]
    void AddSpace([Optional, DefaultParameterValue(false)] ref bool DontActivate);
  }
}
