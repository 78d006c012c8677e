/*
 * Declares a COM-imported spell-checker class whose methods have no managed bodies. Each one is an
 * extern InternalCall stub, so the runtime sends the call to the COM object named by the class
 * Guid, using the member's DispId. Events come back through the __CSpChecker source interface
 * named in ComSourceInterfaces.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SolvaRen;
using DAO;
using EnvDTE;

namespace ZalviTra
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("0D771125-275E-40DA-BB9E-AF63D16BCA63")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("ZalviTra.__CSpChecker\0\0")]
	public partial class CSpCheckerClass : _CSpChecker, CSpChecker, __CSpChecker_Event
	{
		#region Member Functions

		#region From CSpChecker

		/// <summary>
		/// Every argument is passed by reference and marshalled both ways, so the COM side can
		/// replace any of the passed objects as well as set EmptyGrid.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809344)]
		public virtual extern void Init(
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE oDTE,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref AddIn oAddIn,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettingsObject_HKCU,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettingsObject_HKLM,
			[In, Out, MarshalAs(UnmanagedType.Interface)] ref Workspace csWorkspace,
			[In, Out] ref bool EmptyGrid);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809345)]
		public virtual extern void ExecuteCommand([In, Out] ref int CommandID);

		/// <summary>
		/// NoMsgBox is optional and is false when omitted; being ref, it may come back changed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809346)]
		public virtual extern void DoSpellingCheck([In, Out, Optional, DefaultParameterValue(false)] ref bool NoMsgBox);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809347)]
		public virtual extern void Show();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809348)]
		public virtual extern void Shutdown();

		/// <summary>
		/// The window comes back as a COM interface pointer rather than a managed object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809349)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Window WindowObject();

		#endregion

		#endregion
	}
}
