/*
 * Declares .NET wrappers for seven COM classes. Each class is marked ComImport and carries a CLSID
 * in its Guid attribute, so creating one with new activates the registered COM object instead of
 * running managed code. Every member is an extern InternalCall stub: the runtime sends the call
 * through the COM interfaces the class lists, matching members by DispId. It converts arguments as
 * the MarshalAs attributes direct, turning strings into BSTRs, object into IDispatch or VARIANT,
 * and named types into interface pointers. The classes share no state; any state lives inside the
 * COM objects they wrap.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen
{
	///<summary>
	///Прокси-класс для активного класса CGridExSupport
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("90014816-6D38-460B-90A0-76E823A22F43")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			CGridExSupportClass
		:_CGridExSupport,
		CGridExSupport
	{
		/// <summary>
		/// AppSettingsObject is ref with In and Out, so a reference the COM side writes back
		/// replaces the caller's variable after the call returns.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030000)]
		public virtual	extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettingsObject);

		/// <summary>
		/// grdX is typed object but marshaled as IDispatch, so a managed object passed here reaches
		/// COM through a COM-callable wrapper.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030001)]
		public virtual	extern void ShowFields([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX);

		/// <summary>
		/// Because IsReplace is ref with In and Out, the caller must pass a variable, and the COM
		/// side may change it; bool crosses as VARIANT_BOOL by default in COM interop.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030002)]
		public virtual	extern void ShowFieldsForExtendedFind([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref bool IsReplace);

		/// <summary>
		/// iTab is a short, the 16-bit automation integer, so the caller must narrow larger values
		/// before the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		public virtual	extern void GroupBy([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short iTab);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		public virtual	extern void Sort([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX);

		/// <summary>
		/// DefaultParameterValue(true) records true as the value used for HideCol when a caller
		/// omits it; ColIndex is a 16-bit ref like iTab.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		public virtual	extern void GroupByThisColumn([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short ColIndex, [In, Out, Optional, DefaultParameterValue(true)] ref bool HideCol);

		/// <summary>
		/// ShowCol has the same optional shape as HideCol in GroupByThisColumn, also defaulting to
		/// true.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030006)]
		public virtual	extern void RemoveGroup([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short GroupIndex, [In, Out, Optional, DefaultParameterValue(true)] ref bool ShowCol);
	}
	///<summary>
	///Прокси-класс для активного класса CHtmlHelp
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("E5DCE5A6-A3E8-4B0B-A1F3-C7FB43975F04")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			CHtmlHelpClass
		:_CHtmlHelp,
		CHtmlHelp
	{
		/// <summary>
		/// FileName crosses as a BSTR by ref with In and Out, so the caller's string may be
		/// replaced by what the COM side writes back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		public virtual	extern void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);

		/// <summary>
		/// set_CallerHWnd and get_CallerHWnd share one DispId because together they form a single
		/// COM property; the handle is carried as a 32-bit int rather than IntPtr.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030002)]
		public virtual	extern void set_CallerHWnd([In, Out] ref int p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030002)]
		public virtual	extern int get_CallerHWnd();

		/// <summary>
		/// Like the CallerHWnd pair, the FileName getter and setter share a DispId; the marshaler
		/// allocates and frees a BSTR for each call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030001)]
		public virtual	extern void set_FileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

		/// <summary>
		/// The returned BSTR is copied into a new managed string, and a null BSTR comes back as
		/// null.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030001)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual	extern string get_FileName();

		/// <summary>
		/// WindowName follows the same getter and setter layout under its own DispId.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030000)]
		public virtual	extern void set_WindowName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030000)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual	extern string get_WindowName();

		/// <summary>
		/// These calls take no arguments; a failure HRESULT from the COM object surfaces in the
		/// caller as a COMException or a mapped .NET exception.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		public virtual	extern void ShowContents();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		public virtual	extern void ShowIndex();

		/// <summary>
		/// Topic is a BSTR by ref with In and Out, so the caller's variable can change after the
		/// call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030006)]
		public virtual	extern void ShowTopic([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Topic);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030008)]
		public virtual	extern void Shutdown();
	}
	///<summary>
	///Прокси-класс для активного класса CMCPBuffers
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("3F0B04FC-CD6E-4EE0-B190-7BC8FDB03E04")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			CMCPBuffersClass
		:_CMCPBuffers,
		CMCPBuffers
	{
		/// <summary>
		/// gDbCode and Index are ref without In or Out attributes, which gives default in/out
		/// marshaling; the Database crosses as its COM interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030000)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual	extern string GetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index);

		/// <summary>
		/// Code carries only In, so the BSTR is sent but changes are not copied back into the
		/// caller's string. The result is a VARIANT returned as object, whose CLR type depends on
		/// what the COM side stores; VT_EMPTY becomes null.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030001)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual	extern object LetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index, [In, MarshalAs(UnmanagedType.BStr)] ref string Code);
	}
	///<summary>
	///Прокси-класс для активного класса CMultiMonitors
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("285259DC-1DDD-45A3-ADAB-4BE40E437CC1")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			CMultiMonitorsClass
		:_CMultiMonitors,
		CMultiMonitors
	{
		/// <summary>
		/// This getter takes an argument, so it is a parameterized COM property. hwnd is an In int,
		/// so nothing is copied back, and the returned CMultiMonitor interface pointer is wrapped
		/// in a runtime-callable wrapper.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030007)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual	extern CMultiMonitor get_MonitorForWindow([In] int hwnd);

		/// <summary>
		/// Index is passed by value, and its valid range is set by the COM object, not by this
		/// declaration.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(0x68030000)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual	extern CMultiMonitor get_Monitor([In] int Index);

		/// <summary>
		/// x and y are passed by value as 32-bit ints.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x6003000C)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual	extern CMultiMonitor MonitorForPoint([In] int x, [In] int y);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x6003000B)]
		public virtual	extern void Refresh();
	}
	///<summary>
	///Прокси-класс для активного класса CNull
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("C8A4DF13-9AFE-4409-B822-C140B10AC268")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			CNullClass
		:_CNull,
		CNull
	{
		/// <summary>
		/// Every member here takes Value as a VARIANT by ref, so a managed null crosses as VT_EMPTY
		/// and DBNull.Value as VT_NULL. For this general form, Default is also a VARIANT and the
		/// result comes back as object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030000)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual	extern object NVL([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Default);

		/// <summary>
		/// The typed forms differ only in the type of Default and its recorded default; here it is
		/// true, while the numeric forms record zero.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030001)]
		public virtual	extern bool NVLBool([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(true)] ref bool Default);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030002)]
		public virtual	extern byte NVLByte([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(((byte) 0))] ref byte Default);

		/// <summary>
		/// decimal crosses as COM CURRENCY, a 64-bit integer scaled by 10000, so extra decimal
		/// places are rounded to four and values past about ±922 trillion overflow.
		/// DecimalConstant(4, 0, 0, 0, 0) encodes zero with scale 4, that is, 0.0000.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		[return: MarshalAs(UnmanagedType.Currency)]
		public virtual	extern decimal NVLCur([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.Currency), DecimalConstant(4, 0, (uint)0, (uint)0, (uint)0)] ref decimal Default);

		/// <summary>
		/// NVLDate is the only typed form whose Default is not Optional, so every caller must
		/// supply a DateTime variable; DateTime crosses as an OLE DATE.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		public virtual	extern DateTime NVLDate([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out] ref DateTime Default);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		public virtual	extern double NVLDbl([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0.0)] ref double Default);

		/// <summary>
		/// NVLInt returns a 16-bit short and NVLLng a 32-bit int, matching the automation integer
		/// sizes.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030006)]
		public virtual	extern short NVLInt([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(((short) 0))] ref short Default);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030007)]
		public virtual	extern int NVLLng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0)] ref int Default);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030008)]
		public virtual	extern float NVLSng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0f)] ref float Default);

		/// <summary>
		/// Both Default and the result cross as BSTRs; the result arrives as a new managed string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030009)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual	extern string NVLStr([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Default);
	}
	///<summary>
	///Прокси-класс для активного класса COpenDocuments
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("8F61EF02-E2E6-4853-9F62-7CEAE112C832")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			COpenDocumentsClass
		:_COpenDocuments,
		COpenDocuments,
		System.Collections.IEnumerable
	{
		/// <summary>
		/// Item is an EnvDTE.ProjectItem interface pointer with default in/out ref marshaling. Key
		/// is an optional VARIANT; passing Type.Missing sends VT_ERROR with DISP_E_PARAMNOTFOUND,
		/// the COM marker for an omitted argument.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030002)]
		public virtual	extern void Add([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem Item, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Key);

		/// <summary>
		/// Index is a VARIANT, so Remove and Item accept whatever key types the COM collection
		/// accepts, with no checking in this wrapper.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		public virtual	extern void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual	extern EnvDTE.ProjectItem Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		public virtual	extern void Clear();

		/// <summary>
		/// DispId -4 is DISPID_NEWENUM. The COM side returns an IEnumVARIANT, which
		/// EnumeratorToEnumVariantMarshaler adapts to IEnumerator, so foreach can walk the
		/// collection through IEnumerable; each element arrives as object and must be cast by the
		/// caller.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual	extern System.Collections.IEnumerator GetEnumerator();

		/// <summary>
		/// OperationName is an optional BSTR by ref with a recorded default, so callers may omit
		/// it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030006)]
		public virtual	extern void Show([In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string OperationName);

		/// <summary>
		/// Count is read-only: only a getter is declared, and that getter is an extern InternalCall
		/// like the methods.
		/// </summary>
		[DispId(0x60030007)]
		public virtual	extern int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }
	}
	///<summary>
	///Прокси-класс для активного класса COutputPane
	///</summary>
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("790D0AF5-C4D6-498E-BDB4-655588453FCB")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class			COutputPaneClass
		:_COutputPane,
		COutputPane
	{
		/// <summary>
		/// DTEObject is the Visual Studio automation root, passed by ref as its DTE2 interface
		/// pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030001)]
		public virtual	extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030002)]
		public virtual	extern void Activate();

		/// <summary>
		/// DontActivate is an optional VARIANT_BOOL by ref defaulting to true, with the same shape
		/// on AddTitle and AddSpace; sText is a BSTR that the COM side may rewrite.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		public virtual	extern void AddLine([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(true)] ref bool DontActivate);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		public virtual	extern void AddTitle([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(true)] ref bool DontActivate);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		public virtual	extern void AddSpace([In, Out, Optional, DefaultParameterValue(true)] ref bool DontActivate);
	}
}
