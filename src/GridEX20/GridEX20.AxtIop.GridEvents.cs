/*
 * Declares the dispatch event interface that a COM grid control raises, plus delegate types that
 * managed code uses to subscribe to a few of those events. The control calls each event through
 * IDispatch by its DispId, so the DispIds in __GridEX must match the control's type library, not
 * the order of the declarations. Events that the receiver may veto or answer pass a JSRetBoolean,
 * JSRetVariant or JSRetInteger object, or take [In, Out] ref parameters whose changed values are
 * marshaled back to the control. Each delegate repeats the parameter list of the interface method
 * with the same name, so a handler can be forwarded without converting anything.
 */
namespace GridEX20
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because the interface is declared InterfaceIsIDispatch, every call arrives through
    /// IDispatch::Invoke and is matched by DispId, so reordering members is harmless but changing a
    /// DispId breaks the binding. FHidden keeps the interface out of type library browsers, and
    /// FNonExtensible tells clients that its member set is fixed.
    /// </summary>
    [ComImport, Guid("DCEC976F-7CE9-437D-B38B-35D5FD052B7A"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __GridEX
    {
        /// <summary>
        /// InternalCall with MethodCodeType.Runtime leaves the body to the runtime's COM interop
        /// layer. PreserveSig stops HRESULT translation, so a failing handler result is not
        /// rethrown as an exception. Cancel is an interface reference rather than a ref bool, so
        /// the handler gives its answer through that object.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void BeforeColEdit([In] short ColIndex, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(2)]
        void AfterColEdit([In] short ColIndex);
        /// <summary>
        /// OldValue arrives as a BSTR copied into a managed string, so changing it in the handler
        /// does not travel back to the control.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void BeforeColUpdate([In] int Row, [In] short ColIndex, [In, MarshalAs(UnmanagedType.BStr)] string OldValue, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        /// <summary>
        /// ErrNumber is a plain int. DisplayMessage is an answer object, handled the same way as
        /// the Cancel parameters.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void Error([In] int ErrNumber, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean DisplayMessage);
        /// <summary>
        /// FUiDefault marks this member as the default event that user interface tools pick for the
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FUiDefault), PreserveSig, DispId(5)]
        void BeforeUpdate([In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void AfterColUpdate([In] short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7), PreserveSig]
        void AfterUpdate();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        void Change();
        /// <summary>
        /// Column is passed as a COM interface pointer, so the handler works on the control's live
        /// column object rather than on a copy.
        /// </summary>
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void ColumnHeaderClick([In, MarshalAs(UnmanagedType.Interface)] JSColumn Column);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(10)]
        void GroupByBoxHeaderClick([In, MarshalAs(UnmanagedType.Interface)] JSGroup Group);
        [DispId(11), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void BeforeColMove([In, MarshalAs(UnmanagedType.Interface)] JSColumn Column, [In] short NewPosition, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        void AfterColMove();
        [DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void BeforeColumnDrag([In, MarshalAs(UnmanagedType.Interface)] JSColumn Column, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        void BeforeGroupDrag([In, MarshalAs(UnmanagedType.Interface)] JSGroup Group, [MarshalAs(UnmanagedType.Interface), In] JSRetBoolean Cancel);
        [PreserveSig, DispId(15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AfterGroupChange();
        /// <summary>
        /// From here on most DispIds are written in hex. 0x10 is 16 and continues the sequence
        /// after 15 without a gap; the IDs run without a gap from 1 up to 0x3a, which is 58.
        /// </summary>
        [DispId(0x10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void BeforeGroupChange([In, MarshalAs(UnmanagedType.Interface)] JSGroup Group, [In] jgexGroupChange ChangeOperation, [In] short GroupPosition, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x11)]
        void AfterDelete();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        void BeforeDelete([In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        /// <summary>
        /// RowBookmark is marshaled as a VARIANT and surfaces as object. The handler supplies the
        /// cell content through the JSRetVariant argument, not through a return value.
        /// </summary>
        [PreserveSig, DispId(0x13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FetchData([In] int RowIndex, [In] short ColIndex, [In, MarshalAs(UnmanagedType.Struct)] object RowBookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRetVariant Value);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20), PreserveSig]
        void FetchIcon([In] int RowIndex, [In] short ColIndex, [In, MarshalAs(UnmanagedType.Struct)] object RowBookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRetInteger IconIndex);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        void UnboundDelete([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark);
        /// <summary>
        /// The new row's bookmark is reported back through NewRowBookmark, while Values carries the
        /// data entered for the row.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x16)]
        void UnboundAddNew([In, MarshalAs(UnmanagedType.Interface)] JSRetVariant NewRowBookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRowData Values);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x17)]
        void UnboundUpdate([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRowData Values);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x18)]
        void Click();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x19)]
        void DblClick();
        /// <summary>
        /// KeyCode and Shift are [In, Out] ref shorts, so any value the handler assigns is copied
        /// back to the control after the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1a), PreserveSig]
        void KeyDown([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1b)]
        void KeyUp([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        /// <summary>
        /// X and Y are floats and Button and Shift are shorts, all passed by reference. The same
        /// four-parameter pattern repeats in MouseMove and MouseUp.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c), PreserveSig]
        void MouseDown([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float X, [In, Out] ref float Y);
        [DispId(0x1d), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MouseMove([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float X, [In, Out] ref float Y);
        [PreserveSig, DispId(30), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MouseUp([In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float X, [In, Out] ref float Y);
        /// <summary>
        /// KeyAscii is a single ref short. Whatever the handler leaves in it is what the control
        /// receives back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1f), PreserveSig]
        void KeyPress([In, Out] ref short KeyAscii);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x20), PreserveSig]
        void FirstItemChange();
        [DispId(0x21), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void LeftColChange();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x22)]
        void RowColChange([In] int LastRow, [In] short LastCol);
        /// <summary>
        /// NewColWidth is an int and ColIndex a short. Setting the Cancel object lets the handler
        /// veto the resize, and RowResize and CardResize below follow the same shape.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x23), PreserveSig]
        void ColResize([In] short ColIndex, [In] int NewColWidth, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [DispId(0x24), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RowResize([In] int NewRowHeight, [MarshalAs(UnmanagedType.Interface), In] JSRetBoolean Cancel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x25)]
        void CardResize([In] int NewCardWidth, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [PreserveSig, DispId(0x26), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DropList([In] short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x27), PreserveSig]
        void ListSelected([In] short ColIndex, [In] int ValueListIndex, [In, MarshalAs(UnmanagedType.Struct)] object Value);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(40), PreserveSig]
        void UnboundReadData([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRowData Values);
        [PreserveSig, DispId(0x29), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RowDrag([In] short Button, [In] short Shift);
        /// <summary>
        /// The colors use the OLE_COLOR alias and so marshal as a 32-bit unsigned value. EditFont
        /// is the control's StdFont interface rather than a managed font.
        /// </summary>
        [DispId(0x2a), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void InitCustomEdit([In] short ColIndex, [In, ComAliasName("stdole.OLE_COLOR")] uint EditBackColor, [ComAliasName("stdole.OLE_COLOR"), In] uint EditForeColor, [In, MarshalAs(UnmanagedType.Interface)] stdole.StdFont EditFont);
        /// <summary>
        /// A bool in a COM interface signature marshals as VARIANT_BOOL by default, so EditVisible
        /// crosses as a 16-bit true/false value.
        /// </summary>
        [DispId(0x2b), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowCustomEdit([In] short ColIndex, [In] float EditLeft, [In] float EditTop, [In] float EditWidth, [In] float EditHeight, [In] bool EditVisible);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2c)]
        void EndCustomEdit([In] short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x2d)]
        void OLECompleteDrag([In, Out] ref int Effect);
        /// <summary>
        /// Data is a ref interface pointer, so the handler can hand a different data object back to
        /// the control, along with changed Effect, button, shift and coordinate values.
        /// </summary>
        [DispId(0x2e), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OLEDragDrop([MarshalAs(UnmanagedType.Interface), In, Out] ref JSDataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float X, [In, Out] ref float Y);
        /// <summary>
        /// Unlike OLEDragDrop, this method adds a ref short State after the coordinates, so the two
        /// signatures cannot share one handler.
        /// </summary>
        [DispId(0x2f), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OLEDragOver([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data, [In, Out] ref int Effect, [In, Out] ref short Button, [In, Out] ref short Shift, [In, Out] ref float X, [In, Out] ref float Y, [In, Out] ref short State);
        [DispId(0x30), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OLEGiveFeedback([In, Out] ref int Effect, [In, Out] ref bool DefaultCursors);
        [DispId(0x31), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OLESetData([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data, [In, Out] ref short DataFormat);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(50), PreserveSig]
        void OLEStartDrag([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data, [In, Out] ref int AllowedEffects);
        /// <summary>
        /// This extends BeforeDelete (DispId 0x12) by also passing the row index and a VARIANT
        /// bookmark, so a handler can tell which row is about to go.
        /// </summary>
        [DispId(0x33), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void BeforeDeleteEX([In] int RowIndex, [In, MarshalAs(UnmanagedType.Struct)] object Bookmark, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x34)]
        void ColButtonClick([In] short ColIndex);
        /// <summary>
        /// RowBuffer is passed by reference as an interface, so the handler may edit that row data
        /// or return another object in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x35)]
        void RowFormat([In, Out, MarshalAs(UnmanagedType.Interface)] ref JSRowData RowBuffer);
        /// <summary>
        /// nPages gives the page count ahead of printing. Cancel works like the other veto
        /// arguments, and BeforePrintPage passes both the current page number and that total.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x36), PreserveSig]
        void BeforePrinting([In] int nPages, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x37)]
        void BeforePrintPage([In] int PageNumber, [In] int nPages);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x38)]
        void PrintingProgress([In] float PrintProgress, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
        /// <summary>
        /// NewData carries the text that was not found, and CancelUpdate is the answer object for
        /// the update.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x39)]
        void NotInList([In] short ColIndex, [In, MarshalAs(UnmanagedType.BStr)] string NewData, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean CancelUpdate);
        /// <summary>
        /// SelectionChange has the highest DispId in the interface, 0x3a (58). A new event would
        /// need an ID taken from the control's type library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x3a)]
        void SelectionChange();
    }

    /// <summary>
    /// ComVisible(false) keeps the delegate types out of any exported type library, so they stay a
    /// managed-only detail of event subscription.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_AfterColEditEventHandler([In] short ColIndex);

    /// <summary>
    /// Methods that take no arguments, such as AfterColMove, get delegates with empty parameter
    /// lists, so a handler only learns that the event fired.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_AfterColMoveEventHandler();

    [ComVisible(false)]
    public delegate void __GridEX_AfterColUpdateEventHandler([In] short ColIndex);

    [ComVisible(false)]
    public delegate void __GridEX_AfterDeleteEventHandler();

    [ComVisible(false)]
    public delegate void __GridEX_AfterGroupChangeEventHandler();

    [ComVisible(false)]
    public delegate void __GridEX_AfterUpdateEventHandler();

    /// <summary>
    /// The delegate keeps MarshalAs(UnmanagedType.Interface) on Cancel, which matches BeforeColEdit
    /// in __GridEX, so the same answer object reaches the managed handler.
    /// </summary>
    [ComVisible(false)]
    public delegate void __GridEX_BeforeColEditEventHandler([In] short ColIndex, [In, MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
}
