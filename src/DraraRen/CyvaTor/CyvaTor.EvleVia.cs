/*
 * Declares managed wrappers for six COM classes so that .NET code can create and call them. Every
 * member is extern with a body supplied by the runtime, so each call crosses COM interop to the
 * server registered under the class Guid, and no logic of its own runs here. Each class implements
 * two interfaces and generates no class interface, so callers work through those interfaces.
 * Strings travel as BSTRs, object arguments as VARIANTs, and DAO and EnvDTE objects as interface
 * pointers. Many parameters are in/out by reference, so the server may overwrite the caller's
 * variable.
 */
namespace CyvaTor {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    
    /// <summary>
    /// ComImport with this Guid makes `new CHtmlHelpClass()` activate the registered COM class
    /// through a runtime callable wrapper, and FCanCreate marks it as creatable.
    /// </summary>
    [Guid("E71BC380-61EB-4E36-9B18-1A2D02755BD1")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class CHtmlHelpClass : _CHtmlHelp, CHtmlHelp {
        
        /// <summary>
        /// FileName is an in/out BSTR passed by reference, so after the call the caller's variable
        /// holds whatever string the server leaves in it.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);

        /// <summary>
        /// set_CallerHWnd and get_CallerHWnd share one DispId, so they are the put and get halves
        /// of a single COM property; the setter still takes its int by reference.
        /// </summary>
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_CallerHWnd([In, Out] ref int hwnd);

        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int get_CallerHWnd();

        /// <summary>
        /// Like CallerHWnd, this pair shares a DispId and forms one string property with a
        /// by-reference setter.
        /// </summary>
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_FileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string i);

        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_FileName();

        /// <summary>
        /// Another single property split into a getter and a by-reference setter under one DispId.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_WindowName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string i);

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_WindowName();

        /// <summary>
        /// None of the three display calls takes a file or window argument, so what they act on is
        /// not passed in by these calls.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowContents();

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowIndex();

        /// <summary>
        /// Topic is marshaled in and out as a BSTR, unlike the argument-free display calls above.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowTopic([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Topic);

        /// <summary>
        /// Shutdown is an ordinary COM call and does not release the runtime callable wrapper; that
        /// needs a separate Marshal.ReleaseComObject or garbage collection.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Shutdown();
    }

    /// <summary>
    /// Wraps a COM class whose two methods exchange text under a short index together with a DAO
    /// database reference.
    /// </summary>
    [Guid("1FAF8492-5198-4D5C-8C80-2D85972BDC9B")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class CMCPBuffersClass : _CMCPBuffers, CMCPBuffers {
        /// <summary>
        /// The database is passed by reference as an interface pointer, so the server may replace
        /// the caller's reference; the result comes back as a BSTR.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index);

        /// <summary>
        /// Code goes in as a BSTR by reference, and the result is a VARIANT that surfaces as
        /// object, so its runtime type depends on the server.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index, [MarshalAs(UnmanagedType.BStr)] ref string Code);
    }

    /// <summary>
    /// Wraps a COM class that hands out CMultiMonitor objects looked up by window, by index or by
    /// point.
    /// </summary>
    [Guid("72E844A7-8183-476C-86AC-BED0E1AAAA29")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class CMultiMonitorsClass : _CMultiMonitors, CMultiMonitors {
        
        /// <summary>
        /// The get_ prefix and DispId pattern make this and get_Monitor parameterized property
        /// getters; hwnd is passed in only, as a 32-bit int.
        /// </summary>
        [DispId(1745027079)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMultiMonitor get_MonitorForWindow([In] int hwnd);

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMultiMonitor get_Monitor([In] int Index);

        /// <summary>
        /// Unlike the getters, MonitorForPoint is a plain method taking x and y by value.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CMultiMonitor MonitorForPoint([In] int x, [In] int y);

        /// <summary>
        /// Refresh takes no arguments and returns nothing, so any change shows only through later
        /// lookups.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Refresh();
    }

    /// <summary>
    /// Wraps a COM class of NVL methods, each taking a VARIANT Value and a Default and returning
    /// one fixed type.
    /// </summary>
    [Guid("FAB4F928-2AB6-4EAA-96E6-E43CBBF488B5")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class CNullClass : _CNull, CNull {
        
        /// <summary>
        /// The general form exchanges both arguments and the result as VARIANTs, so the result's
        /// type is whatever the server returns.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object NVL([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Default);

        /// <summary>
        /// Every typed variant except NVLDate marks Default as optional, so it falls back to the
        /// value in DefaultParameterValue (false here) when omitted.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool NVLBool([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(false)] ref bool Default);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern byte NVLByte([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((byte)0)] ref byte Default);

        /// <summary>
        /// The default is a decimal constant with scale 4 and zero magnitude, that is 0.0000.
        /// Currency marshaling stores the value as a 64-bit integer scaled by 10000, so 12.345
        /// crosses as 123450. Values beyond about ±922 trillion cannot convert and fail before the
        /// call.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Currency)]
        public virtual extern decimal NVLCur([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.Currency), DecimalConstant(4, 0, 0U, 0U, 0U)] ref decimal Default);

        /// <summary>
        /// Default has no Optional or default value here, so callers must always supply a DateTime.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern DateTime NVLDate([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out] ref DateTime Default);

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double NVLDbl([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0d)] ref double Default);

        /// <summary>
        /// NVLInt returns a 16-bit short and NVLLng a 32-bit int, each defaulting to zero.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern short NVLInt([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((short)0)] ref short Default);

        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int NVLLng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0)] ref int Default);

        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern float NVLSng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0f)] ref float Default);

        /// <summary>
        /// The string default is the empty string, marshaled as a BSTR.
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string NVLStr([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string Default);
    }

    /// <summary>
    /// Wraps a COM collection of EnvDTE.ProjectItem objects; implementing IEnumerable lets foreach
    /// walk it through GetEnumerator.
    /// </summary>
    [Guid("71FAE4C9-2644-4F71-BCE4-D7F035055167")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class COpenDocumentsClass : _COpenDocuments, COpenDocuments, System.Collections.IEnumerable {
        
        /// <summary>
        /// Key is an optional in/out VARIANT, so it may be left out; how the collection uses it is
        /// decided by the server.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Add([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem Item, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Key);

        /// <summary>
        /// Remove and Item take Index as a VARIANT, so the accepted index kinds are decided by the
        /// server.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.ProjectItem Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();

        /// <summary>
        /// Count is read-only; only its getter is forwarded to COM.
        /// </summary>
        [DispId(1610809345)]
        public virtual extern int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    
        /// <summary>
        /// DispId -4 is the standard new-enum member. The custom marshaler turns the returned
        /// IEnumVARIANT into an IEnumerator, and the concatenated literals form one
        /// assembly-qualified type name that must resolve when the call is first marshaled.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, " +
            "CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50" +
            "a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// OperationName is optional and defaults to the empty string; it is by-reference but
        /// carries no explicit In/Out flags, unlike most parameters here.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Show([Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string OperationName);
    }

    /// <summary>
    /// Wraps a COM class that writes lines, titles and spacing, taking a DTE automation object
    /// through Init.
    /// </summary>
    [Guid("029EEE8E-A0F6-4E71-AB19-3A76AAB64147")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class COutputPaneClass : _COutputPane, COutputPane {
        
        /// <summary>
        /// The DTE object is passed by reference as an interface pointer.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Activate();

        /// <summary>
        /// DontActivate is optional and defaults to false when omitted, as it does for AddTitle and
        /// AddSpace.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddLine([MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(false)] ref bool DontActivate);

        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddTitle([MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(false)] ref bool DontActivate);

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddSpace([In, Out, Optional, DefaultParameterValue(false)] ref bool DontActivate);
    }
}
