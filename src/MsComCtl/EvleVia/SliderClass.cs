/*
 * Wraps the slider COM control, whose calls go to the COM object, and _Value is the default member
 * that late-bound callers reach without naming one.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("F08DF954-8592-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
	[DefaultMember("_Value")]
	[ComSourceInterfaces("MsComCtl.EvleVia.ISliderEvents\0\0")]
	public class SliderClass : ISlider, Slider, ISliderEvents_Event
	{
		[DispId(12)]
		public virtual extern void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppMouseIcon);

		/// <summary>
		/// Refresh, ClearSel, DoClick and AboutBox carry PreserveSig, so the runtime calls them
		/// with the signature as declared and does not turn a failing HRESULT into an exception,
		/// whereas OLEDrag lacks it and does.
		/// </summary>
		[DispId(-550)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();

		[DispId(14)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		public virtual extern void ClearSel();

		/// <summary>
		/// Hidden from browsers like AboutBox, but still callable from code.
		/// </summary>
		[DispId(-551)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		public virtual extern void DoClick();

		[DispId(1552)]
		public virtual extern void OLEDrag();

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		public virtual extern void AboutBox();
	}
}
