#pragma warning disable 1591

namespace GridEX20
{
    using System.Runtime.InteropServices;
    using stdole;

    /// <summary>
    /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM callers
    /// reach the instance only through interfaces it implements, such as __GridEX; FHidden marks
    /// the type as hidden in type-library browsers.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class __GridEX_SinkHelper : __GridEX
    {
        /// <summary>
        /// Each delegate field serves only the method with the matching name, and null means that
        /// event is silently dropped; the fields are public and can be assigned or combined
        /// directly, and with a multicast delegate every subscribed handler runs in order within
        /// the one call.
        /// </summary>
        public __GridEX_NotInListEventHandler m_NotInListDelegate;
        public __GridEX_SelectionChangeEventHandler m_SelectionChangeDelegate;
        public __GridEX_MouseMoveEventHandler m_MouseMoveDelegate;
        public __GridEX_MouseUpEventHandler m_MouseUpDelegate;
        public __GridEX_KeyPressEventHandler m_KeyPressDelegate;
        public __GridEX_FirstItemChangeEventHandler m_FirstItemChangeDelegate;
        public __GridEX_LeftColChangeEventHandler m_LeftColChangeDelegate;
        public __GridEX_RowColChangeEventHandler m_RowColChangeDelegate;
        public __GridEX_ColResizeEventHandler m_ColResizeDelegate;
        public __GridEX_RowResizeEventHandler m_RowResizeDelegate;
        public __GridEX_CardResizeEventHandler m_CardResizeDelegate;
        public __GridEX_DropListEventHandler m_DropListDelegate;
        public __GridEX_ListSelectedEventHandler m_ListSelectedDelegate;
        public __GridEX_UnboundReadDataEventHandler m_UnboundReadDataDelegate;
        public __GridEX_RowDragEventHandler m_RowDragDelegate;
        public __GridEX_InitCustomEditEventHandler m_InitCustomEditDelegate;
        public __GridEX_ShowCustomEditEventHandler m_ShowCustomEditDelegate;
        public __GridEX_EndCustomEditEventHandler m_EndCustomEditDelegate;
        public __GridEX_OLECompleteDragEventHandler m_OLECompleteDragDelegate;
        public __GridEX_OLEDragDropEventHandler m_OLEDragDropDelegate;
        public __GridEX_OLEDragOverEventHandler m_OLEDragOverDelegate;
        public __GridEX_OLEGiveFeedbackEventHandler m_OLEGiveFeedbackDelegate;
        public __GridEX_OLESetDataEventHandler m_OLESetDataDelegate;
        public __GridEX_OLEStartDragEventHandler m_OLEStartDragDelegate;
        public __GridEX_BeforeDeleteEXEventHandler m_BeforeDeleteEXDelegate;
        public __GridEX_ColButtonClickEventHandler m_ColButtonClickDelegate;
        public __GridEX_RowFormatEventHandler m_RowFormatDelegate;
        public __GridEX_BeforePrintingEventHandler m_BeforePrintingDelegate;
        public __GridEX_BeforePrintPageEventHandler m_BeforePrintPageDelegate;
        public __GridEX_PrintingProgressEventHandler m_PrintingProgressDelegate;
        public __GridEX_BeforeColEditEventHandler m_BeforeColEditDelegate;
        public __GridEX_AfterColEditEventHandler m_AfterColEditDelegate;
        public __GridEX_BeforeColUpdateEventHandler m_BeforeColUpdateDelegate;
        public __GridEX_ErrorEventHandler m_ErrorDelegate;
        public __GridEX_BeforeUpdateEventHandler m_BeforeUpdateDelegate;
        public __GridEX_AfterColUpdateEventHandler m_AfterColUpdateDelegate;
        public __GridEX_AfterUpdateEventHandler m_AfterUpdateDelegate;
        public __GridEX_ChangeEventHandler m_ChangeDelegate;
        public __GridEX_ColumnHeaderClickEventHandler m_ColumnHeaderClickDelegate;
        public __GridEX_GroupByBoxHeaderClickEventHandler m_GroupByBoxHeaderClickDelegate;
        public __GridEX_BeforeColMoveEventHandler m_BeforeColMoveDelegate;
        public __GridEX_AfterColMoveEventHandler m_AfterColMoveDelegate;
        public __GridEX_BeforeColumnDragEventHandler m_BeforeColumnDragDelegate;
        public __GridEX_BeforeGroupDragEventHandler m_BeforeGroupDragDelegate;
        public __GridEX_AfterGroupChangeEventHandler m_AfterGroupChangeDelegate;
        public __GridEX_BeforeGroupChangeEventHandler m_BeforeGroupChangeDelegate;
        public __GridEX_AfterDeleteEventHandler m_AfterDeleteDelegate;
        public __GridEX_BeforeDeleteEventHandler m_BeforeDeleteDelegate;
        public __GridEX_FetchDataEventHandler m_FetchDataDelegate;
        public __GridEX_FetchIconEventHandler m_FetchIconDelegate;
        public __GridEX_UnboundDeleteEventHandler m_UnboundDeleteDelegate;
        public __GridEX_UnboundAddNewEventHandler m_UnboundAddNewDelegate;
        public __GridEX_UnboundUpdateEventHandler m_UnboundUpdateDelegate;
        public __GridEX_ClickEventHandler m_ClickDelegate;
        public __GridEX_DblClickEventHandler m_DblClickDelegate;
        public __GridEX_KeyDownEventHandler m_KeyDownDelegate;
        public __GridEX_KeyUpEventHandler m_KeyUpDelegate;
        public __GridEX_MouseDownEventHandler m_MouseDownDelegate;
        /// <summary>
        /// Set to 0 by the constructor and not read or written anywhere else in this class, so its
        /// value is whatever outside code stores here.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Forwards the short, string and JSRetBoolean arguments as received; with no handler
        /// assigned, the caller's cancel object is left untouched.
        /// </summary>
        public void NotInList(short colIndex, string text, JSRetBoolean cancel)
        {
            if (m_NotInListDelegate != null)
            {
                m_NotInListDelegate(colIndex, text, cancel);
            }
        }
        /// <summary>
        /// Parameterless notification; the only effect is running the handler, if one is set.
        /// </summary>
        public void SelectionChange()
        {
            if (m_SelectionChangeDelegate != null)
            {
                m_SelectionChangeDelegate();
            }
        }
        /// <summary>
        /// All four parameters are ref, so a handler that changes button, shift, x or y writes into
        /// the caller's variables; with several handlers combined, each later handler sees the
        /// values left by the earlier ones.
        /// </summary>
        public void MouseMove(ref short button, ref short shift, ref float x, ref float y)
        {
            if (m_MouseMoveDelegate != null)
            {
                m_MouseMoveDelegate(ref button, ref shift, ref x, ref y);
            }
        }
        /// <summary>
        /// Same shape and ref behaviour as MouseMove and MouseDown, so a handler written for one
        /// signature fits the other two.
        /// </summary>
        public void MouseUp(ref short button, ref short shift, ref float x, ref float y)
        {
            if (m_MouseUpDelegate != null)
            {
                m_MouseUpDelegate(ref button, ref shift, ref x, ref y);
            }
        }
        /// <summary>
        /// Because keyAscii is ref, a handler that sets it to 0 leaves the caller's variable at 0
        /// after this returns; when no handler is set, the value comes back unchanged.
        /// </summary>
        public void KeyPress(ref short keyAscii)
        {
            if (m_KeyPressDelegate != null)
            {
                m_KeyPressDelegate(ref keyAscii);
            }
        }
        /// <summary>
        /// No arguments travel with this call, so a handler that needs details must read them from
        /// elsewhere.
        /// </summary>
        public void FirstItemChange()
        {
            if (m_FirstItemChangeDelegate != null)
            {
                m_FirstItemChangeDelegate();
            }
        }
        /// <summary>
        /// Parameterless, like FirstItemChange; nothing flows back to the caller.
        /// </summary>
        public void LeftColChange()
        {
            if (m_LeftColChangeDelegate != null)
            {
                m_LeftColChangeDelegate();
            }
        }
        /// <summary>
        /// The int and short are passed by value, so a handler cannot alter what the caller holds.
        /// </summary>
        public void RowColChange(int lastRow, short lastCol)
        {
            if (m_RowColChangeDelegate != null)
            {
                m_RowColChangeDelegate(lastRow, lastCol);
            }
        }
        /// <summary>
        /// The only way a handler can answer here is through the cancel object; newWidth is a copy,
        /// so changing it has no effect on the caller.
        /// </summary>
        public void ColResize(short colIndex, int newWidth, JSRetBoolean cancel)
        {
            if (m_ColResizeDelegate != null)
            {
                m_ColResizeDelegate(colIndex, newWidth, cancel);
            }
        }
        /// <summary>
        /// Same pattern as ColResize, without a column index.
        /// </summary>
        public void RowResize(int newHeight, JSRetBoolean cancel)
        {
            if (m_RowResizeDelegate != null)
            {
                m_RowResizeDelegate(newHeight, cancel);
            }
        }
        /// <summary>
        /// Like RowResize, the width is a copy and the answer can go back only through the cancel
        /// object.
        /// </summary>
        public void CardResize(int newWidth, JSRetBoolean cancel)
        {
            if (m_CardResizeDelegate != null)
            {
                m_CardResizeDelegate(newWidth, cancel);
            }
        }
        /// <summary>
        /// Forwards only the column index.
        /// </summary>
        public void DropList(short colIndex)
        {
            if (m_DropListDelegate != null)
            {
                m_DropListDelegate(colIndex);
            }
        }
        /// <summary>
        /// The object value is forwarded as received, without conversion or checking.
        /// </summary>
        public void ListSelected(short colIndex, int valueListIndex, object value)
        {
            if (m_ListSelectedDelegate != null)
            {
                m_ListSelectedDelegate(colIndex, valueListIndex, value);
            }
        }
        /// <summary>
        /// The JSRowData argument is the only channel through which a handler can return row
        /// contents, since the method returns nothing.
        /// </summary>
        public void UnboundReadData(int rowIndex, object bookmark, JSRowData values)
        {
            if (m_UnboundReadDataDelegate != null)
            {
                m_UnboundReadDataDelegate(rowIndex, bookmark, values);
            }
        }
        /// <summary>
        /// button and shift are by value here, unlike the ref parameters of the mouse methods.
        /// </summary>
        public void RowDrag(short button, short shift)
        {
            if (m_RowDragDelegate != null)
            {
                m_RowDragDelegate(button, shift);
            }
        }
        /// <summary>
        /// The colour values and font are passed through without change; because the uints are
        /// copies, a handler changing them does not affect the caller.
        /// </summary>
        public void InitCustomEdit(short colIndex, uint foreColor, uint backColor, StdFont font)
        {
            if (m_InitCustomEditDelegate != null)
            {
                m_InitCustomEditDelegate(colIndex, foreColor, backColor, font);
            }
        }
        /// <summary>
        /// All geometry and the visible flag are copies, so nothing the handler does to them flows
        /// back.
        /// </summary>
        public void ShowCustomEdit(short colIndex, float left, float top, float width, float height, bool visible)
        {
            if (m_ShowCustomEditDelegate != null)
            {
                m_ShowCustomEditDelegate(colIndex, left, top, width, height, visible);
            }
        }
        public void EndCustomEdit(short colIndex)
        {
            if (m_EndCustomEditDelegate != null)
            {
                m_EndCustomEditDelegate(colIndex);
            }
        }
        /// <summary>
        /// effect is ref, so the handler's value replaces the caller's.
        /// </summary>
        public void OLECompleteDrag(ref int effect)
        {
            if (m_OLECompleteDragDelegate != null)
            {
                m_OLECompleteDragDelegate(ref effect);
            }
        }
        /// <summary>
        /// Even data is ref, so a handler can swap in a different JSDataObject reference for the
        /// caller, not only read the one passed in.
        /// </summary>
        public void OLEDragDrop(ref JSDataObject data, ref int effect, ref short button, ref short shift, ref float x, ref float y)
        {
            if (m_OLEDragDropDelegate != null)
            {
                m_OLEDragDropDelegate(ref data, ref effect, ref button, ref shift, ref x, ref y);
            }
        }
        /// <summary>
        /// Seven ref parameters, one more than OLEDragDrop (state); every one may be rewritten by
        /// the handler.
        /// </summary>
        public void OLEDragOver(ref JSDataObject data, ref int effect, ref short button, ref short shift, ref float x, ref float y, ref short state)
        {
            if (m_OLEDragOverDelegate != null)
            {
                m_OLEDragOverDelegate(ref data, ref effect, ref button, ref shift, ref x, ref y, ref state);
            }
        }
        /// <summary>
        /// Both effect and defaultCursors are ref, so a handler can change either before control
        /// returns.
        /// </summary>
        public void OLEGiveFeedback(ref int effect, ref bool defaultCursors)
        {
            if (m_OLEGiveFeedbackDelegate != null)
            {
                m_OLEGiveFeedbackDelegate(ref effect, ref defaultCursors);
            }
        }
        /// <summary>
        /// data and dataFormat are both ref; a handler can replace the data reference as well as
        /// the format value.
        /// </summary>
        public void OLESetData(ref JSDataObject data, ref short dataFormat)
        {
            if (m_OLESetDataDelegate != null)
            {
                m_OLESetDataDelegate(ref data, ref dataFormat);
            }
        }
        /// <summary>
        /// allowedEffects is ref, so a handler can change it as seen by the caller.
        /// </summary>
        public void OLEStartDrag(ref JSDataObject data, ref int allowedEffects)
        {
            if (m_OLEStartDragDelegate != null)
            {
                m_OLEStartDragDelegate(ref data, ref allowedEffects);
            }
        }
        /// <summary>
        /// Uses its own field, separate from m_BeforeDeleteDelegate, so subscribing to BeforeDelete
        /// does not cover this call, and the reverse is also true.
        /// </summary>
        public void BeforeDeleteEX(int rowIndex, object bookmark, JSRetBoolean cancel)
        {
            if (m_BeforeDeleteEXDelegate != null)
            {
                m_BeforeDeleteEXDelegate(rowIndex, bookmark, cancel);
            }
        }
        /// <summary>
        /// Forwards only the column index.
        /// </summary>
        public void ColButtonClick(short colIndex)
        {
            if (m_ColButtonClickDelegate != null)
            {
                m_ColButtonClickDelegate(colIndex);
            }
        }
        /// <summary>
        /// rowBuffer is ref, so a handler may replace the JSRowData reference itself.
        /// </summary>
        public void RowFormat(ref JSRowData rowBuffer)
        {
            if (m_RowFormatDelegate != null)
            {
                m_RowFormatDelegate(ref rowBuffer);
            }
        }
        /// <summary>
        /// totalPages is a copy; the cancel object is the handler's only way to answer.
        /// </summary>
        public void BeforePrinting(int totalPages, JSRetBoolean cancel)
        {
            if (m_BeforePrintingDelegate != null)
            {
                m_BeforePrintingDelegate(totalPages, cancel);
            }
        }
        /// <summary>
        /// Both page numbers are passed by value, and nothing returns to the caller.
        /// </summary>
        public void BeforePrintPage(int pageNumber, int totalPages)
        {
            if (m_BeforePrintPageDelegate != null)
            {
                m_BeforePrintPageDelegate(pageNumber, totalPages);
            }
        }
        /// <summary>
        /// percentComplete is forwarded as the float received, with no range check here.
        /// </summary>
        public void PrintingProgress(float percentComplete, JSRetBoolean cancel)
        {
            if (m_PrintingProgressDelegate != null)
            {
                m_PrintingProgressDelegate(percentComplete, cancel);
            }
        }
        /// <summary>
        /// Forwards colIndex and cancel with the same cancel-object pattern as the other Before
        /// methods.
        /// </summary>
        public void BeforeColEdit(short colIndex, JSRetBoolean cancel)
        {
            if (m_BeforeColEditDelegate != null)
            {
                m_BeforeColEditDelegate(colIndex, cancel);
            }
        }
        /// <summary>
        /// Forwards only colIndex.
        /// </summary>
        public void AfterColEdit(short colIndex)
        {
            if (m_AfterColEditDelegate != null)
            {
                m_AfterColEditDelegate(colIndex);
            }
        }
        /// <summary>
        /// oldValue is passed through as received, and any answer goes back through cancel.
        /// </summary>
        public void BeforeColUpdate(int rowIndex, short colIndex, string oldValue, JSRetBoolean cancel)
        {
            if (m_BeforeColUpdateDelegate != null)
            {
                m_BeforeColUpdateDelegate(rowIndex, colIndex, oldValue, cancel);
            }
        }
        /// <summary>
        /// The error number is forwarded without interpretation; displayErrorMessage is the
        /// handler's return channel.
        /// </summary>
        public void Error(int errorNumber, JSRetBoolean displayErrorMessage)
        {
            if (m_ErrorDelegate != null)
            {
                m_ErrorDelegate(errorNumber, displayErrorMessage);
            }
        }
        /// <summary>
        /// Only a cancel object is forwarded.
        /// </summary>
        public void BeforeUpdate(JSRetBoolean cancel)
        {
            if (m_BeforeUpdateDelegate != null)
            {
                m_BeforeUpdateDelegate(cancel);
            }
        }
        /// <summary>
        /// Forwards only colIndex.
        /// </summary>
        public void AfterColUpdate(short colIndex)
        {
            if (m_AfterColUpdateDelegate != null)
            {
                m_AfterColUpdateDelegate(colIndex);
            }
        }
        /// <summary>
        /// Parameterless, like Change below.
        /// </summary>
        public void AfterUpdate()
        {
            if (m_AfterUpdateDelegate != null)
            {
                m_AfterUpdateDelegate();
            }
        }
        public void Change()
        {
            if (m_ChangeDelegate != null)
            {
                m_ChangeDelegate();
            }
        }
        /// <summary>
        /// The JSColumn reference is forwarded as is.
        /// </summary>
        public void ColumnHeaderClick(JSColumn column)
        {
            if (m_ColumnHeaderClickDelegate != null)
            {
                m_ColumnHeaderClickDelegate(column);
            }
        }
        /// <summary>
        /// The JSGroup reference is forwarded as is.
        /// </summary>
        public void GroupByBoxHeaderClick(JSGroup group)
        {
            if (m_GroupByBoxHeaderClickDelegate != null)
            {
                m_GroupByBoxHeaderClickDelegate(group);
            }
        }
        /// <summary>
        /// column and newPosition are forwarded unchanged alongside the cancel object.
        /// </summary>
        public void BeforeColMove(JSColumn column, short newPosition, JSRetBoolean cancel)
        {
            if (m_BeforeColMoveDelegate != null)
            {
                m_BeforeColMoveDelegate(column, newPosition, cancel);
            }
        }
        public void AfterColMove()
        {
            if (m_AfterColMoveDelegate != null)
            {
                m_AfterColMoveDelegate();
            }
        }
        /// <summary>
        /// Forwards the column with its cancel object.
        /// </summary>
        public void BeforeColumnDrag(JSColumn column, JSRetBoolean cancel)
        {
            if (m_BeforeColumnDragDelegate != null)
            {
                m_BeforeColumnDragDelegate(column, cancel);
            }
        }
        /// <summary>
        /// Same pattern as BeforeColumnDrag, with a JSGroup.
        /// </summary>
        public void BeforeGroupDrag(JSGroup group, JSRetBoolean cancel)
        {
            if (m_BeforeGroupDragDelegate != null)
            {
                m_BeforeGroupDragDelegate(group, cancel);
            }
        }
        /// <summary>
        /// Parameterless.
        /// </summary>
        public void AfterGroupChange()
        {
            if (m_AfterGroupChangeDelegate != null)
            {
                m_AfterGroupChangeDelegate();
            }
        }
        /// <summary>
        /// The jgexGroupChange value is forwarded without being checked against its defined
        /// members.
        /// </summary>
        public void BeforeGroupChange(JSGroup group, jgexGroupChange changeOperation, short newGroupPosition, JSRetBoolean cancel)
        {
            if (m_BeforeGroupChangeDelegate != null)
            {
                m_BeforeGroupChangeDelegate(group, changeOperation, newGroupPosition, cancel);
            }
        }
        /// <summary>
        /// Parameterless, and independent of the BeforeDelete and BeforeDeleteEX fields.
        /// </summary>
        public void AfterDelete()
        {
            if (m_AfterDeleteDelegate != null)
            {
                m_AfterDeleteDelegate();
            }
        }
        /// <summary>
        /// Only a cancel object is forwarded.
        /// </summary>
        public void BeforeDelete(JSRetBoolean cancel)
        {
            if (m_BeforeDeleteDelegate != null)
            {
                m_BeforeDeleteDelegate(cancel);
            }
        }
        /// <summary>
        /// Since the method is void, a fetched value can reach the caller only through the
        /// JSRetVariant argument; with no handler set, that object is left as it was.
        /// </summary>
        public void FetchData(int rowIndex, short colIndex, object bookmark, JSRetVariant value)
        {
            if (m_FetchDataDelegate != null)
            {
                m_FetchDataDelegate(rowIndex, colIndex, bookmark, value);
            }
        }
        /// <summary>
        /// As with FetchData, the icon index can come back only through the JSRetInteger object.
        /// </summary>
        public void FetchIcon(int rowIndex, short colIndex, object bookmark, JSRetInteger iconIndex)
        {
            if (m_FetchIconDelegate != null)
            {
                m_FetchIconDelegate(rowIndex, colIndex, bookmark, iconIndex);
            }
        }
        /// <summary>
        /// Forwards row index and bookmark; nothing returns.
        /// </summary>
        public void UnboundDelete(int rowIndex, object bookmark)
        {
            if (m_UnboundDeleteDelegate != null)
            {
                m_UnboundDeleteDelegate(rowIndex, bookmark);
            }
        }
        /// <summary>
        /// The new row's bookmark can go back only through newRowBookmark, and values is passed
        /// through unchanged.
        /// </summary>
        public void UnboundAddNew(JSRetVariant newRowBookmark, JSRowData values)
        {
            if (m_UnboundAddNewDelegate != null)
            {
                m_UnboundAddNewDelegate(newRowBookmark, values);
            }
        }
        /// <summary>
        /// Same arguments as UnboundReadData, forwarded to a separate field.
        /// </summary>
        public void UnboundUpdate(int rowIndex, object bookmark, JSRowData values)
        {
            if (m_UnboundUpdateDelegate != null)
            {
                m_UnboundUpdateDelegate(rowIndex, bookmark, values);
            }
        }
        /// <summary>
        /// Parameterless.
        /// </summary>
        public void Click()
        {
            if (m_ClickDelegate != null)
            {
                m_ClickDelegate();
            }
        }
        /// <summary>
        /// Parameterless, with a field separate from Click, so each needs its own subscription.
        /// </summary>
        public void DblClick()
        {
            if (m_DblClickDelegate != null)
            {
                m_DblClickDelegate();
            }
        }
        /// <summary>
        /// keyCode and shift are ref, so a handler's changes reach the caller's variables.
        /// </summary>
        public void KeyDown(ref short keyCode, ref short shift)
        {
            if (m_KeyDownDelegate != null)
            {
                m_KeyDownDelegate(ref keyCode, ref shift);
            }
        }
        /// <summary>
        /// Same ref behaviour as KeyDown.
        /// </summary>
        public void KeyUp(ref short keyCode, ref short shift)
        {
            if (m_KeyUpDelegate != null)
            {
                m_KeyUpDelegate(ref keyCode, ref shift);
            }
        }
        /// <summary>
        /// Same ref behaviour as MouseMove and MouseUp.
        /// </summary>
        public void MouseDown(ref short button, ref short shift, ref float x, ref float y)
        {
            if (m_MouseDownDelegate != null)
            {
                m_MouseDownDelegate(ref button, ref shift, ref x, ref y);
            }
        }
        /// <summary>
        /// Internal, so only code in the same assembly can create instances.
        /// </summary>
        internal __GridEX_SinkHelper()
        {
            // Sets the cookie to zero explicitly; every delegate field starts null by default, so
            // every method is a no-op until a field is assigned.
            m_dwCookie = 0;
        }
    }
}

#pragma warning restore 1591
