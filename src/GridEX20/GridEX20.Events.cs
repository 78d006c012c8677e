/*
 * Connects the COM source interfaces of the grid and the preview to managed events. The delegates
 * give each event's handler signature, with VARIANT, BSTR, interface and by-reference parameters
 * marked for marshaling. The __GridEX_Event and __GEXPreview_Event interfaces list the events, and
 * ComEventInterface names the provider type that serves them. When code subscribes on a
 * GridEXClass or GEXPreviewClass, the runtime-supplied extern accessors hand the delegate to the
 * matching provider, whose explicit events forward it to its add_ and remove_ methods. Each
 * provider's Finalize, under a lock on the provider, unadvises every recorded sink cookie and then
 * releases the connection point once.
 */
namespace GridEX20
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    // The rest of the event delegates of __GridEX, one per source method and with its signature.
    [ComVisible(false)]
    public delegate void __GridEX_BeforeColUpdateEventHandler([In] int Row, [In] short ColIndex, [In, MarshalAs(UnmanagedType.BStr)] string OldValue, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// ErrNumber comes by value. DisplayMessage is an object marshaled inward only, so reassigning
    /// the parameter inside the handler never reaches the grid; only calls made on that object can.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_ErrorEventHandler([In] int ErrNumber, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean DisplayMessage);
    /// <summary>
    /// ComVisible(false) keeps these delegate types out of what COM sees if the assembly is
    /// exported, so they serve only managed subscribers.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_BeforeColumnDragEventHandler([In, MarshalAs(UnmanagedType.Interface)] JSColumn Column, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// Here the Cancel parameter lists MarshalAs before In. Attribute order has no effect, so it
    /// marshals exactly like the other Cancel parameters.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_BeforeGroupDragEventHandler([In, MarshalAs(UnmanagedType.Interface)] JSGroup Group, [MarshalAs(UnmanagedType.Interface), In] JSRetBoolean Cancel);
    /// <summary>
    /// UnmanagedType.Struct on an object parameter means the bookmark arrives as a VARIANT
    /// converted to a boxed managed value. ColIndex is a 16-bit short while RowIndex is a 32-bit
    /// int, so no column index above 32767 can be passed.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_FetchDataEventHandler([In] int RowIndex, [In] short ColIndex, [In, MarshalAs(UnmanagedType.Struct)] object RowBookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRetVariant Value);
    /// <summary>
    /// FetchIcon has the same three leading parameters as FetchData. It differs only in the last
    /// one, an integer holder instead of a variant holder.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_FetchIconEventHandler([In] int RowIndex, [In] short ColIndex, [In, MarshalAs(UnmanagedType.Struct)] object RowBookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRetInteger IconIndex);
    /// <summary>
    /// The bookmark arrives boxed, and two boxes are different objects. Comparing it with a stored
    /// bookmark must use Equals: with ==, two equal values such as 5 and 5 compare as references
    /// and give false.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_UnboundDeleteEventHandler([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark);
    /// <summary>
    /// UnboundAddNew carries no row index and no bookmark value. It carries only a variant holder
    /// named NewRowBookmark and the row's values in a JSRowData.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_UnboundAddNewEventHandler([In, MarshalAs(UnmanagedType.Interface)] JSRetVariant NewRowBookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRowData Values);
    /// <summary>
    /// UnboundUpdate and UnboundReadData have the same parameter shape: index, VARIANT bookmark and
    /// JSRowData. So one method with that signature can be attached to both events through two
    /// delegate instances of different types.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_UnboundUpdateEventHandler([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRowData Values);
    /// <summary>
    /// ColResize, RowResize and CardResize each pass the new size as a 32-bit int followed by a
    /// Cancel holder. Only ColResize also names a column, with the usual 16-bit index.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_ColResizeEventHandler([In] short ColIndex, [In] int NewColWidth, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// RowResize also lists MarshalAs before In on Cancel, which changes nothing. Its signature
    /// identifies no particular row.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_RowResizeEventHandler([In] int NewRowHeight, [MarshalAs(UnmanagedType.Interface), In] JSRetBoolean Cancel);
    /// <summary>
    /// CardResize reports a width only. No height parameter exists in this signature.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_CardResizeEventHandler([In] int NewCardWidth, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// ListSelected gives the column, the position within its value list and the chosen value as a
    /// VARIANT. Its signature has no Cancel holder.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_ListSelectedEventHandler([In] short ColIndex, [In] int ValueListIndex, [In, MarshalAs(UnmanagedType.Struct)] object Value);
    /// <summary>
    /// UnboundReadData has the same shape as UnboundUpdate. The row's contents pass through the
    /// JSRowData object rather than through a by-reference argument.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_UnboundReadDataEventHandler([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRowData Values);
    /// <summary>
    /// Data and DataFormat are ref with In and Out, so whatever the handler assigns to them is
    /// marshaled back to the grid when it returns. If Data is replaced by another JSDataObject,
    /// that object is what goes back.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_OLESetDataEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data, [In, Out] ref short DataFormat);
    /// <summary>
    /// AllowedEffects is in-out as well. The int left in it when the handler returns, not the one
    /// it received, is the value passed back.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_OLEStartDragEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data, [In, Out] ref int AllowedEffects);
    /// <summary>
    /// BeforeDeleteEX identifies the row by both index and VARIANT bookmark, in the same order as
    /// UnboundDelete, and adds a Cancel holder at the end.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_BeforeDeleteEXEventHandler([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// RowBuffer is passed by reference in both directions. The handler may call into the JSRowData
    /// it received or assign a different one, and the reference left in the parameter is marshaled
    /// back after return.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_RowFormatEventHandler([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSRowData RowBuffer);
    /// <summary>
    /// BeforePrinting hands over the page count nPages as an int, together with a Cancel holder.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_BeforePrintingEventHandler([In] int nPages, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// PrintProgress is a 32-bit float. Because of rounding, checking it against one exact value
    /// with == can miss, so compare it with a tolerance or with greater-or-equal.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_PrintingProgressEventHandler([In] float PrintProgress, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
    /// <summary>
    /// NotInList passes the text as a BSTR turned into a managed string. Its holder is named
    /// CancelUpdate rather than Cancel.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_NotInListEventHandler([In] short ColIndex, [In, MarshalAs(UnmanagedType.BStr)] string NewData, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean CancelUpdate);

    /// <summary>
    /// The managed events of the source interface __GridEX; the runtime hands each subscription to
    /// __GridEX_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__GridEX), typeof(__GridEX_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __GridEX_Event
    {
        /// <summary>
        /// The event names here must match those declared on GridEXClass and implemented explicitly
        /// in __GridEX_EventProvider. Renaming one here without the provider's matching line leaves
        /// that explicit implementation naming an event the interface lacks, and it no longer
        /// compiles.
        /// </summary>
        event __GridEX_BeforeColEditEventHandler BeforeColEdit;
        event __GridEX_AfterColEditEventHandler AfterColEdit;
        event __GridEX_BeforeColUpdateEventHandler BeforeColUpdate;
        event __GridEX_ErrorEventHandler Error;
        event __GridEX_BeforeUpdateEventHandler BeforeUpdate;
        event __GridEX_AfterColUpdateEventHandler AfterColUpdate;
        event __GridEX_AfterUpdateEventHandler AfterUpdate;
        event __GridEX_ChangeEventHandler Change;
        event __GridEX_ColumnHeaderClickEventHandler ColumnHeaderClick;
        event __GridEX_GroupByBoxHeaderClickEventHandler GroupByBoxHeaderClick;
        event __GridEX_BeforeColMoveEventHandler BeforeColMove;
        event __GridEX_AfterColMoveEventHandler AfterColMove;
        event __GridEX_BeforeColumnDragEventHandler BeforeColumnDrag;
        event __GridEX_BeforeGroupDragEventHandler BeforeGroupDrag;
        event __GridEX_AfterGroupChangeEventHandler AfterGroupChange;
        event __GridEX_BeforeGroupChangeEventHandler BeforeGroupChange;
        event __GridEX_AfterDeleteEventHandler AfterDelete;
        event __GridEX_BeforeDeleteEventHandler BeforeDelete;
        /// <summary>
        /// FetchData and FetchIcon use the holder objects of their delegates. A subscriber reads
        /// the row and column from the arguments and works only through the holder to deliver
        /// anything back.
        /// </summary>
        event __GridEX_FetchDataEventHandler FetchData;
        event __GridEX_FetchIconEventHandler FetchIcon;
        event __GridEX_UnboundDeleteEventHandler UnboundDelete;
        event __GridEX_UnboundAddNewEventHandler UnboundAddNew;
        event __GridEX_UnboundUpdateEventHandler UnboundUpdate;
        /// <summary>
        /// From Click on, the list continues with input, navigation, resize, custom-edit, OLE drag
        /// and printing events, each declared once and typed by its own delegate.
        /// </summary>
        event __GridEX_ClickEventHandler Click;
        event __GridEX_DblClickEventHandler DblClick;
        event __GridEX_KeyDownEventHandler KeyDown;
        event __GridEX_KeyUpEventHandler KeyUp;
        event __GridEX_MouseDownEventHandler MouseDown;
        event __GridEX_MouseMoveEventHandler MouseMove;
        event __GridEX_MouseUpEventHandler MouseUp;
        event __GridEX_KeyPressEventHandler KeyPress;
        event __GridEX_FirstItemChangeEventHandler FirstItemChange;
        event __GridEX_LeftColChangeEventHandler LeftColChange;
        event __GridEX_RowColChangeEventHandler RowColChange;
        event __GridEX_ColResizeEventHandler ColResize;
        event __GridEX_RowResizeEventHandler RowResize;
        event __GridEX_CardResizeEventHandler CardResize;
        event __GridEX_DropListEventHandler DropList;
        event __GridEX_ListSelectedEventHandler ListSelected;
        event __GridEX_UnboundReadDataEventHandler UnboundReadData;
        event __GridEX_RowDragEventHandler RowDrag;
        event __GridEX_InitCustomEditEventHandler InitCustomEdit;
        event __GridEX_ShowCustomEditEventHandler ShowCustomEdit;
        event __GridEX_EndCustomEditEventHandler EndCustomEdit;
        event __GridEX_OLECompleteDragEventHandler OLECompleteDrag;
        event __GridEX_OLEDragDropEventHandler OLEDragDrop;
        event __GridEX_OLEDragOverEventHandler OLEDragOver;
        event __GridEX_OLEGiveFeedbackEventHandler OLEGiveFeedback;
        event __GridEX_OLESetDataEventHandler OLESetData;
        event __GridEX_OLEStartDragEventHandler OLEStartDrag;
        event __GridEX_BeforeDeleteEXEventHandler BeforeDeleteEX;
        event __GridEX_ColButtonClickEventHandler ColButtonClick;
        event __GridEX_RowFormatEventHandler RowFormat;
        event __GridEX_BeforePrintingEventHandler BeforePrinting;
        event __GridEX_BeforePrintPageEventHandler BeforePrintPage;
        event __GridEX_PrintingProgressEventHandler PrintingProgress;
        event __GridEX_NotInListEventHandler NotInList;
        /// <summary>
        /// SelectionChange ends the list. The GridEXClass events and the provider's explicit events
        /// follow this interface in the same order, 58 in each.
        /// </summary>
        event __GridEX_SelectionChangeEventHandler SelectionChange;
    }

    public partial class GridEXClass
    {
        /// <summary>
        /// The method: target puts InternalCall on the event's add and remove methods. Because the
        /// event is extern and has no body, the runtime supplies those methods and passes the
        /// delegate to the __GridEX_Event implementation named by ComEventInterface.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeColEditEventHandler BeforeColEdit;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_AfterColEditEventHandler AfterColEdit;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeColUpdateEventHandler BeforeColUpdate;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ErrorEventHandler Error;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeUpdateEventHandler BeforeUpdate;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_AfterColUpdateEventHandler AfterColUpdate;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_AfterUpdateEventHandler AfterUpdate;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ChangeEventHandler Change;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ColumnHeaderClickEventHandler ColumnHeaderClick;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_GroupByBoxHeaderClickEventHandler GroupByBoxHeaderClick;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeColMoveEventHandler BeforeColMove;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_AfterColMoveEventHandler AfterColMove;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeColumnDragEventHandler BeforeColumnDrag;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeGroupDragEventHandler BeforeGroupDrag;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_AfterGroupChangeEventHandler AfterGroupChange;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeGroupChangeEventHandler BeforeGroupChange;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_AfterDeleteEventHandler AfterDelete;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeDeleteEventHandler BeforeDelete;
        /// <summary>
        /// These events are virtual and public, so a subscriber on a GridEXClass reference reaches
        /// the same runtime-supplied accessors as one that goes through the GridEX interface.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_FetchDataEventHandler FetchData;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_FetchIconEventHandler FetchIcon;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_UnboundDeleteEventHandler UnboundDelete;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_UnboundAddNewEventHandler UnboundAddNew;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_UnboundUpdateEventHandler UnboundUpdate;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ClickEventHandler Click;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_DblClickEventHandler DblClick;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_KeyDownEventHandler KeyDown;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_KeyUpEventHandler KeyUp;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_MouseDownEventHandler MouseDown;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_MouseMoveEventHandler MouseMove;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_MouseUpEventHandler MouseUp;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_KeyPressEventHandler KeyPress;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_FirstItemChangeEventHandler FirstItemChange;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_LeftColChangeEventHandler LeftColChange;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_RowColChangeEventHandler RowColChange;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ColResizeEventHandler ColResize;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_RowResizeEventHandler RowResize;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_CardResizeEventHandler CardResize;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_DropListEventHandler DropList;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ListSelectedEventHandler ListSelected;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_UnboundReadDataEventHandler UnboundReadData;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_RowDragEventHandler RowDrag;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_InitCustomEditEventHandler InitCustomEdit;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ShowCustomEditEventHandler ShowCustomEdit;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_EndCustomEditEventHandler EndCustomEdit;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_OLECompleteDragEventHandler OLECompleteDrag;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_OLEDragDropEventHandler OLEDragDrop;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_OLEDragOverEventHandler OLEDragOver;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_OLEGiveFeedbackEventHandler OLEGiveFeedback;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_OLESetDataEventHandler OLESetData;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_OLEStartDragEventHandler OLEStartDrag;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforeDeleteEXEventHandler BeforeDeleteEX;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_ColButtonClickEventHandler ColButtonClick;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_RowFormatEventHandler RowFormat;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforePrintingEventHandler BeforePrinting;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_BeforePrintPageEventHandler BeforePrintPage;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_PrintingProgressEventHandler PrintingProgress;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_NotInListEventHandler NotInList;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GridEX_SelectionChangeEventHandler SelectionChange;
    }

    internal sealed partial class __GridEX_EventProvider
    {
        /// <summary>
        /// Each explicit event passes the delegate unchanged to the add_ or remove_ method of the
        /// same name on this provider. Being explicit, these events can be reached only through a
        /// __GridEX_Event reference, which is how the runtime calls them.
        /// </summary>
        event __GridEX_BeforeColEditEventHandler __GridEX_Event.BeforeColEdit { add { add_BeforeColEdit(value); } remove { remove_BeforeColEdit(value); } }
        event __GridEX_AfterColEditEventHandler __GridEX_Event.AfterColEdit { add { add_AfterColEdit(value); } remove { remove_AfterColEdit(value); } }
        event __GridEX_BeforeColUpdateEventHandler __GridEX_Event.BeforeColUpdate { add { add_BeforeColUpdate(value); } remove { remove_BeforeColUpdate(value); } }
        event __GridEX_ErrorEventHandler __GridEX_Event.Error { add { add_Error(value); } remove { remove_Error(value); } }
        event __GridEX_BeforeUpdateEventHandler __GridEX_Event.BeforeUpdate { add { add_BeforeUpdate(value); } remove { remove_BeforeUpdate(value); } }
        event __GridEX_AfterColUpdateEventHandler __GridEX_Event.AfterColUpdate { add { add_AfterColUpdate(value); } remove { remove_AfterColUpdate(value); } }
        event __GridEX_AfterUpdateEventHandler __GridEX_Event.AfterUpdate { add { add_AfterUpdate(value); } remove { remove_AfterUpdate(value); } }
        event __GridEX_ChangeEventHandler __GridEX_Event.Change { add { add_Change(value); } remove { remove_Change(value); } }
        event __GridEX_ColumnHeaderClickEventHandler __GridEX_Event.ColumnHeaderClick { add { add_ColumnHeaderClick(value); } remove { remove_ColumnHeaderClick(value); } }
        event __GridEX_GroupByBoxHeaderClickEventHandler __GridEX_Event.GroupByBoxHeaderClick { add { add_GroupByBoxHeaderClick(value); } remove { remove_GroupByBoxHeaderClick(value); } }
        event __GridEX_BeforeColMoveEventHandler __GridEX_Event.BeforeColMove { add { add_BeforeColMove(value); } remove { remove_BeforeColMove(value); } }
        event __GridEX_AfterColMoveEventHandler __GridEX_Event.AfterColMove { add { add_AfterColMove(value); } remove { remove_AfterColMove(value); } }
        event __GridEX_BeforeColumnDragEventHandler __GridEX_Event.BeforeColumnDrag { add { add_BeforeColumnDrag(value); } remove { remove_BeforeColumnDrag(value); } }
        event __GridEX_BeforeGroupDragEventHandler __GridEX_Event.BeforeGroupDrag { add { add_BeforeGroupDrag(value); } remove { remove_BeforeGroupDrag(value); } }
        event __GridEX_AfterGroupChangeEventHandler __GridEX_Event.AfterGroupChange { add { add_AfterGroupChange(value); } remove { remove_AfterGroupChange(value); } }
        event __GridEX_BeforeGroupChangeEventHandler __GridEX_Event.BeforeGroupChange { add { add_BeforeGroupChange(value); } remove { remove_BeforeGroupChange(value); } }
        event __GridEX_AfterDeleteEventHandler __GridEX_Event.AfterDelete { add { add_AfterDelete(value); } remove { remove_AfterDelete(value); } }
        event __GridEX_BeforeDeleteEventHandler __GridEX_Event.BeforeDelete { add { add_BeforeDelete(value); } remove { remove_BeforeDelete(value); } }
        /// <summary>
        /// FetchData is wired the same way as every other event here. The add accessor and the
        /// remove accessor each call only their own method, so a removal never goes through the add
        /// path.
        /// </summary>
        event __GridEX_FetchDataEventHandler __GridEX_Event.FetchData { add { add_FetchData(value); } remove { remove_FetchData(value); } }
        event __GridEX_FetchIconEventHandler __GridEX_Event.FetchIcon { add { add_FetchIcon(value); } remove { remove_FetchIcon(value); } }
        event __GridEX_UnboundDeleteEventHandler __GridEX_Event.UnboundDelete { add { add_UnboundDelete(value); } remove { remove_UnboundDelete(value); } }
        event __GridEX_UnboundAddNewEventHandler __GridEX_Event.UnboundAddNew { add { add_UnboundAddNew(value); } remove { remove_UnboundAddNew(value); } }
        event __GridEX_UnboundUpdateEventHandler __GridEX_Event.UnboundUpdate { add { add_UnboundUpdate(value); } remove { remove_UnboundUpdate(value); } }
        event __GridEX_ClickEventHandler __GridEX_Event.Click { add { add_Click(value); } remove { remove_Click(value); } }
        event __GridEX_DblClickEventHandler __GridEX_Event.DblClick { add { add_DblClick(value); } remove { remove_DblClick(value); } }
        event __GridEX_KeyDownEventHandler __GridEX_Event.KeyDown { add { add_KeyDown(value); } remove { remove_KeyDown(value); } }
        event __GridEX_KeyUpEventHandler __GridEX_Event.KeyUp { add { add_KeyUp(value); } remove { remove_KeyUp(value); } }
        event __GridEX_MouseDownEventHandler __GridEX_Event.MouseDown { add { add_MouseDown(value); } remove { remove_MouseDown(value); } }
        event __GridEX_MouseMoveEventHandler __GridEX_Event.MouseMove { add { add_MouseMove(value); } remove { remove_MouseMove(value); } }
        event __GridEX_MouseUpEventHandler __GridEX_Event.MouseUp { add { add_MouseUp(value); } remove { remove_MouseUp(value); } }
        event __GridEX_KeyPressEventHandler __GridEX_Event.KeyPress { add { add_KeyPress(value); } remove { remove_KeyPress(value); } }
        event __GridEX_FirstItemChangeEventHandler __GridEX_Event.FirstItemChange { add { add_FirstItemChange(value); } remove { remove_FirstItemChange(value); } }
        event __GridEX_LeftColChangeEventHandler __GridEX_Event.LeftColChange { add { add_LeftColChange(value); } remove { remove_LeftColChange(value); } }
        event __GridEX_RowColChangeEventHandler __GridEX_Event.RowColChange { add { add_RowColChange(value); } remove { remove_RowColChange(value); } }
        event __GridEX_ColResizeEventHandler __GridEX_Event.ColResize { add { add_ColResize(value); } remove { remove_ColResize(value); } }
        event __GridEX_RowResizeEventHandler __GridEX_Event.RowResize { add { add_RowResize(value); } remove { remove_RowResize(value); } }
        event __GridEX_CardResizeEventHandler __GridEX_Event.CardResize { add { add_CardResize(value); } remove { remove_CardResize(value); } }
        event __GridEX_DropListEventHandler __GridEX_Event.DropList { add { add_DropList(value); } remove { remove_DropList(value); } }
        event __GridEX_ListSelectedEventHandler __GridEX_Event.ListSelected { add { add_ListSelected(value); } remove { remove_ListSelected(value); } }
        event __GridEX_UnboundReadDataEventHandler __GridEX_Event.UnboundReadData { add { add_UnboundReadData(value); } remove { remove_UnboundReadData(value); } }
        event __GridEX_RowDragEventHandler __GridEX_Event.RowDrag { add { add_RowDrag(value); } remove { remove_RowDrag(value); } }
        event __GridEX_InitCustomEditEventHandler __GridEX_Event.InitCustomEdit { add { add_InitCustomEdit(value); } remove { remove_InitCustomEdit(value); } }
        event __GridEX_ShowCustomEditEventHandler __GridEX_Event.ShowCustomEdit { add { add_ShowCustomEdit(value); } remove { remove_ShowCustomEdit(value); } }
        event __GridEX_EndCustomEditEventHandler __GridEX_Event.EndCustomEdit { add { add_EndCustomEdit(value); } remove { remove_EndCustomEdit(value); } }
        event __GridEX_OLECompleteDragEventHandler __GridEX_Event.OLECompleteDrag { add { add_OLECompleteDrag(value); } remove { remove_OLECompleteDrag(value); } }
        event __GridEX_OLEDragDropEventHandler __GridEX_Event.OLEDragDrop { add { add_OLEDragDrop(value); } remove { remove_OLEDragDrop(value); } }
        event __GridEX_OLEDragOverEventHandler __GridEX_Event.OLEDragOver { add { add_OLEDragOver(value); } remove { remove_OLEDragOver(value); } }
        event __GridEX_OLEGiveFeedbackEventHandler __GridEX_Event.OLEGiveFeedback { add { add_OLEGiveFeedback(value); } remove { remove_OLEGiveFeedback(value); } }
        event __GridEX_OLESetDataEventHandler __GridEX_Event.OLESetData { add { add_OLESetData(value); } remove { remove_OLESetData(value); } }
        event __GridEX_OLEStartDragEventHandler __GridEX_Event.OLEStartDrag { add { add_OLEStartDrag(value); } remove { remove_OLEStartDrag(value); } }
        event __GridEX_BeforeDeleteEXEventHandler __GridEX_Event.BeforeDeleteEX { add { add_BeforeDeleteEX(value); } remove { remove_BeforeDeleteEX(value); } }
        event __GridEX_ColButtonClickEventHandler __GridEX_Event.ColButtonClick { add { add_ColButtonClick(value); } remove { remove_ColButtonClick(value); } }
        event __GridEX_RowFormatEventHandler __GridEX_Event.RowFormat { add { add_RowFormat(value); } remove { remove_RowFormat(value); } }
        event __GridEX_BeforePrintingEventHandler __GridEX_Event.BeforePrinting { add { add_BeforePrinting(value); } remove { remove_BeforePrinting(value); } }
        event __GridEX_BeforePrintPageEventHandler __GridEX_Event.BeforePrintPage { add { add_BeforePrintPage(value); } remove { remove_BeforePrintPage(value); } }
        event __GridEX_PrintingProgressEventHandler __GridEX_Event.PrintingProgress { add { add_PrintingProgress(value); } remove { remove_PrintingProgress(value); } }
        event __GridEX_NotInListEventHandler __GridEX_Event.NotInList { add { add_NotInList(value); } remove { remove_NotInList(value); } }
        event __GridEX_SelectionChangeEventHandler __GridEX_Event.SelectionChange { add { add_SelectionChange(value); } remove { remove_SelectionChange(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // Locking on the provider itself makes this clean-up exclusive with any other code
            // that locks the same instance. It also keeps two clean-up calls from running at the
            // same time.
            lock (this)
            {
                // A null connection point means either that none was obtained or that clean-up
                // already ran, since the steps below set it to null. In both cases a second call
                // returns here and does nothing.
                if (m_ConnectionPoint == null)
                    return;
                // Each helper holds the cookie that its Advise returned, and passing that cookie
                // to Unadvise disconnects the sink. If Unadvise throws, the exception leaves the
                // lock and the release and nulling below do not run.
                foreach (__GridEX_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // ReleaseComObject decrements the runtime wrapper's reference count. The field is
                // set to null right after, so code here does not use the released wrapper again.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // The helper list is dropped together with the connection point, so both fields
                // are null after clean-up.
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// The managed events of the source interface __GEXPreview; the runtime hands each subscription to
    /// __GEXPreview_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__GEXPreview), typeof(__GEXPreview_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __GEXPreview_Event
    {
        /// <summary>
        /// The preview exposes six events, served the same way as the grid's: this interface lists
        /// them, GEXPreviewClass declares accessors that the runtime supplies, and
        /// __GEXPreview_EventProvider forwards its explicit implementations to its add_ and remove_
        /// methods.
        /// </summary>
        event __GEXPreview_OnCloseClickEventHandler OnCloseClick;
        event __GEXPreview_OnPrintClickEventHandler OnPrintClick;
        event __GEXPreview_BeforePaginatingEventHandler BeforePaginating;
        event __GEXPreview_AfterPaginatingEventHandler AfterPaginating;
        event __GEXPreview_ZoomChangedEventHandler ZoomChanged;
        event __GEXPreview_PageChangedEventHandler PageChanged;
    }

    public partial class GEXPreviewClass
    {
        /// <summary>
        /// As on GridEXClass, method: places InternalCall on the add and remove methods that the
        /// event declares. An extern event has no backing field for the attribute to land on.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GEXPreview_OnCloseClickEventHandler OnCloseClick;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GEXPreview_OnPrintClickEventHandler OnPrintClick;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GEXPreview_BeforePaginatingEventHandler BeforePaginating;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GEXPreview_AfterPaginatingEventHandler AfterPaginating;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GEXPreview_ZoomChangedEventHandler ZoomChanged;
        [method: MethodImpl(MethodImplOptions.InternalCall)] public virtual extern event __GEXPreview_PageChangedEventHandler PageChanged;
    }

    internal sealed partial class __GEXPreview_EventProvider
    {
        /// <summary>
        /// The accessors are explicit, so subscribers use the public events of GEXPreviewClass, and
        /// the runtime reaches these through __GEXPreview_Event.
        /// </summary>
        event __GEXPreview_OnCloseClickEventHandler __GEXPreview_Event.OnCloseClick { add { add_OnCloseClick(value); } remove { remove_OnCloseClick(value); } }
        event __GEXPreview_OnPrintClickEventHandler __GEXPreview_Event.OnPrintClick { add { add_OnPrintClick(value); } remove { remove_OnPrintClick(value); } }
        event __GEXPreview_BeforePaginatingEventHandler __GEXPreview_Event.BeforePaginating { add { add_BeforePaginating(value); } remove { remove_BeforePaginating(value); } }
        event __GEXPreview_AfterPaginatingEventHandler __GEXPreview_Event.AfterPaginating { add { add_AfterPaginating(value); } remove { remove_AfterPaginating(value); } }
        event __GEXPreview_ZoomChangedEventHandler __GEXPreview_Event.ZoomChanged { add { add_ZoomChanged(value); } remove { remove_ZoomChanged(value); } }
        event __GEXPreview_PageChangedEventHandler __GEXPreview_Event.PageChanged { add { add_PageChanged(value); } remove { remove_PageChanged(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // These are the same steps as the grid provider's clean-up, applied to the preview's
            // own connection point and helper list. Holding the lock makes the null check and the
            // nulling below one step for any other code that locks this instance.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // The cookie in each helper is the only link between a sink and the connection
                // point. A helper taken out of the list without Unadvise would stay advised after
                // this loop.
                foreach (__GEXPreview_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // The release comes only after every cookie has been unadvised, because Unadvise
                // is called through the connection point. Swapping the two steps would call
                // Unadvise on a released wrapper.
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                // After this, both fields are null, so a later call returns at the null check
                // above.
                m_aEventSinkHelpers = null;
            }
        }
    }
}
