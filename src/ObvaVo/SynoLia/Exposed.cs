/*
 * Declares the COM contract for a browser control's two events and a code-flow control's three
 * callable methods, plus delegates matching the event signatures. Event sinks receive calls by
 * DispId on __CBrowser and can forward them to the delegate types; _DocCodeFlow is called from
 * .NET into the component.
 */
using System.Runtime.InteropServices;
using GridEX20;

namespace SynoLia
	{
		/// <summary>
		/// The generated __CBrowser interface exposed by the dispids holding events
		/// </summary>
		[ComImport]
		[Guid("2E0CF703-16C4-489B-94F4-5E8C1E93BA26")]
		[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
		[TypeLibType((short)4240)]
		public interface __CBrowser
		{
			  [PreserveSig, DispId(1)]
			  void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
			  /// <summary>
			  /// Line is [In] only, so a handler cannot send a value back, unlike the ref
			  /// parameters of FindMenuPopupAsked.
			  /// </summary>
			  [PreserveSig, DispId(2)]
			  void SelectInCode([In] int Line); 
		}

		/// <summary>
		/// Public delegates for the __CBrowser event callbacks
		/// </summary> 
		[ComVisible(false)]
		public delegate void __CBrowser_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
		/// <summary>
		/// Keep this signature identical to the event's, or forwarding from the sink will not
		/// compile.
		/// </summary>
		[ComVisible(false)]
		public delegate void __CBrowser_SelectInCodeEventHandler([In] int Line);

	/// <summary>
	/// Declaration of the generated DocCodeFlow extended OCX interface
	/// </summary>
	[TypeLibType((short)4304)]
	[ComImport]
	[Guid("2871C71A-B4B6-4214-BB93-5093C45F789E")]
	public interface _DocCodeFlow
		{
		  /// <summary>
		  /// These DispIds skip values, so each must match the component; as a dual interface,
		  /// declaration order also fixes the vtable slots.
		  /// </summary>
		  [DispId(1610809346)]
		  void LoadSettings();
		  [DispId(1610809347)]
		  void ParseMethod();
		  [DispId(1610809350)]
		  void SetToolbarSkin([In, Out] ref bool isVS11);
		}
	}
