/*
 * Declares the event interface a slider ActiveX control raises, plus one delegate per event so
 * that managed code can handle those notifications. The interface is dispatch-only, so the control
 * calls each method through IDispatch::Invoke by its DispId. The DispId values decide which method
 * runs, not the method names or their order. Each delegate repeats one event method's parameter
 * list, ref parameters included, so a handler sees and can change the same values the sink method
 * receives.
 */
namespace MsComCtl.AxtIop {
	using System;
	using System.Runtime.InteropServices;
	
	
	/// <summary>
	/// The Guid is the IID of the control's outgoing event interface, and a sink is matched to the
	/// control by it, so it must stay exactly as declared.
	/// </summary>
	[ComImport()]
	[Guid("F08DF953-8592-11D1-B16A-00C0F0283628")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	public interface ISliderEvents {
		
		/// <summary>
		/// DispIds -600 and -602 through -607 are the standard OLE stock-event ids for Click,
		/// KeyDown, KeyPress, KeyUp, MouseDown, MouseMove and MouseUp. Scroll and Change use the
		/// control's own ids 1 and 2.
		/// </summary>
		[PreserveSig()]
		[DispId(-600)]
		void Click();
		
		/// <summary>
		/// KeyCode is passed by ref, so a value the handler writes back returns to the control
		/// after the call. Shift is passed by value.
		/// </summary>
		[PreserveSig()]
		[DispId(-602)]
		void KeyDown(ref short KeyCode, short Shift);
		
		[PreserveSig()]
		[DispId(-603)]
		void KeyPress(ref short KeyAscii);
		
		[PreserveSig()]
		[DispId(-604)]
		void KeyUp(ref short KeyCode, short Shift);
		
		/// <summary>
		/// Coordinates are ints tagged as OLE_XPOS_PIXELS and OLE_YPOS_PIXELS in the type library,
		/// and MouseMove and MouseUp share this parameter list.
		/// </summary>
		[PreserveSig()]
		[DispId(-605)]
		void MouseDown(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
		
		[PreserveSig()]
		[DispId(-606)]
		void MouseMove(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
		
		[PreserveSig()]
		[DispId(-607)]
		void MouseUp(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
		
		[PreserveSig()]
		[DispId(1)]
		void Scroll();
		
		[PreserveSig()]
		[DispId(2)]
		void Change();
		
		/// <summary>
		/// The OLE drag events, ids 1550 to 1555, pass every argument [In, Out] by ref, so a
		/// handler can change values such as AllowedEffects or Effect and the control reads them
		/// back.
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
		
		/// <summary>
		/// Unlike the mouse events, the drag-over and drop events carry x and y as ref float with
		/// no pixel alias. Only OLEDragOver adds State.
		/// </summary>
		[PreserveSig()]
		[DispId(1554)]
		void OLEDragOver([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y, [In, Out] ref short State);
		
		[PreserveSig()]
		[DispId(1555)]
		void OLEDragDrop([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
	}
	
	
	/// <summary>
	/// These delegates are ComVisible(false), so they serve managed subscribers only. Their
	/// marshaling attributes copy the interface's, so each signature lines up with its event
	/// method.
	/// </summary>
	[ComVisible(false)]
	public delegate void ISliderEvents_ClickEventHandler();
	
	[ComVisible(false)]
	public delegate void ISliderEvents_KeyDownEventHandler(ref short KeyCode, short Shift);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_KeyPressEventHandler(ref short KeyAscii);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_KeyUpEventHandler(ref short KeyCode, short Shift);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_MouseDownEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_MouseMoveEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_MouseUpEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_ScrollEventHandler();
	
	[ComVisible(false)]
	public delegate void ISliderEvents_ChangeEventHandler();
	
	[ComVisible(false)]
	public delegate void ISliderEvents_OLEStartDragEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int AllowedEffects);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_OLEGiveFeedbackEventHandler([In, Out] ref int Effect, [In, Out] ref bool DefaultCursors);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_OLESetDataEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref short DataFormat);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_OLECompleteDragEventHandler([In, Out] ref int Effect);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_OLEDragOverEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y, [In, Out] ref short State);
	
	[ComVisible(false)]
	public delegate void ISliderEvents_OLEDragDropEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref DataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float x, [In, Out] ref float y);
}
