/*
 * Wraps a COM coclass whose extern methods forward calls to the COM object by DispId. Init
 * receives the combo box as an IDispatch object plus flags and optional settings. The other three
 * methods take no arguments.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace DraraRen
{
	[ComImport]
	[Guid("0A11F904-CCDB-403B-AB78-11FA2B3DB352")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class CSmartComboBoxClass : _CSmartComboBox, CSmartComboBox
	{
		/// <summary>
		/// MaxCount is a short that defaults to 10 when omitted. AppSettings and KeyName are
		/// optional but have no declared default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809350)]
		public virtual extern void Init([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object ComboBox, [In][Out] ref bool Persistent, [In][Out] ref bool PredictiveText, [In][Out][Optional][MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string KeyName, [In][Out][Optional][DefaultParameterValue((short)10)] ref short MaxCount);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		public virtual extern void AddCurrentItem();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809352)]
		public virtual extern void Load();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		public virtual extern void Save();
	}
}
