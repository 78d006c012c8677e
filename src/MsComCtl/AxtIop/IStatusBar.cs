/*
 * Declares a status-bar ActiveX control's dual command interface, its dispatch-only event
 * interface, and one delegate per event for managed subscribers. Calls into the control go through
 * IStatusBar, and notifications come back through IStatusBarEvents, which the control invokes by
 * DispId. Event arguments passed by ref carry values from the handler back to the control. The
 * panel events hand over a Panel object as an interface pointer.
 */
namespace MsComCtl.AxtIop {
	using System;
	using System.Runtime.InteropServices;
	
	
	/// <summary>
	/// FHidden keeps the interface out of type-library browsers, and FDual allows calls by vtable
	/// or by IDispatch. With no InterfaceType attribute the runtime binds it as dual, so the
	/// declaration order of members fixes their vtable slots and must not change.
	/// </summary>
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("8E3867A1-8586-11D1-B16A-00C0F0283628")]
	public interface IStatusBar {
		
		/// <summary>
		/// The mouse icon is passed as an stdole IPictureDisp interface pointer.
		/// </summary>
		[DispId(5)]
		void let_MouseIcon([In, MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] stdole.IPictureDisp ppMouseIcon);
		
		/// <summary>
		/// -550 and -552 are the standard OLE DispIds for Refresh and AboutBox. AboutBox is also
		/// flagged hidden.
		/// </summary>
		[DispId(-550)]
		void Refresh();
		
		/// <summary>
		/// DispId 1552 here does not clash with IStatusBarEvents.OLESetData, because DispIds only
		/// need to be unique within one interface.
		/// </summary>
		[DispId(1552)]
		void OLEDrag();
		
		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AboutBox();
	}
	
	
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("8E3867A2-8586-11D1-B16A-00C0F0283628")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface IStatusBarEvents {
		
		/// <summary>
		/// PanelClick and PanelDblClick use the control's own DispIds 1 and 2. They pass the Panel
		/// by value as an interface pointer, so the handler cannot replace it.
		/// </summary>
		[PreserveSig()]
		[DispId(1)]
		void PanelClick([MarshalAs(UnmanagedType.Interface)] Panel Panel);
		
		[PreserveSig()]
		[DispId(2)]
		void PanelDblClick([MarshalAs(UnmanagedType.Interface)] Panel Panel);
		
		[PreserveSig()]
		[DispId(-605)]
		void MouseDown(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
		
		[PreserveSig()]
		[DispId(-606)]
		void MouseMove(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
		
		[PreserveSig()]
		[DispId(-607)]
		void MouseUp(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
		
		/// <summary>
		/// Click and DblClick are the stock events -600 and -601 and carry no arguments.
		/// </summary>
		[PreserveSig()]
		[DispId(-600)]
		void Click();
		
		[PreserveSig()]
		[DispId(-601)]
		void DblClick();
		
		/// <summary>
		/// All arguments of the drag events are [In, Out] by ref, so handler changes such as a new
		/// Effect flow back to the control.
		/// </summary>
		[PreserveSig()]
		[DispId(1550)]
		void OLEStartDrag([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int AllowedEffects);
		
		[PreserveSig()]
		[DispId(1551)]
		void OLEGiveFeedback([In, Out] ref int Effect, [In, Out] ref bool DefaultCursors);
		
		[PreserveSig()]
		[DispId(1552)]
		void OLESetData([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref short DataFormat);
		
		[PreserveSig()]
		[DispId(1553)]
		void OLECompleteDrag([In, Out] ref int Effect);
		
		[PreserveSig()]
		[DispId(1554)]
		void OLEDragOver([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y, [In, Out] ref short State);
		
		[PreserveSig()]
		[DispId(1555)]
		void OLEDragDrop([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
	}
	
	/// <summary>
	/// Each ComVisible(false) delegate copies one IStatusBarEvents method signature, marshaling
	/// attributes included, for managed handlers.
	/// </summary>
	[ComVisible(false)]
	public delegate void IStatusBarEvents_PanelClickEventHandler([MarshalAs(UnmanagedType.Interface)] Panel Panel);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_PanelDblClickEventHandler([MarshalAs(UnmanagedType.Interface)] Panel Panel);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_MouseDownEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_MouseMoveEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_MouseUpEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_ClickEventHandler();
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_DblClickEventHandler();
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_OLEStartDragEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int AllowedEffects);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_OLEGiveFeedbackEventHandler([In, Out] ref int Effect, [In, Out] ref bool DefaultCursors);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_OLESetDataEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref short DataFormat);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_OLECompleteDragEventHandler([In, Out] ref int Effect);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_OLEDragOverEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y, [In, Out] ref short State);
	
	[ComVisible(false)]
	public delegate void IStatusBarEvents_OLEDragDropEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
}
