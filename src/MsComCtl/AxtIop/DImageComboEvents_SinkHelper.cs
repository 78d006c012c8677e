/*
 * Implements DImageComboEvents by relaying each event to the matching public delegate field. When
 * that field is null, the event is dropped and nothing else happens. Outside code assigns the
 * delegates. Because the constructor is internal, only this assembly can create the sink.
 */
namespace MsComCtl.AxtIop
{
    using System.ComponentModel;
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class DImageComboEvents_SinkHelper : DImageComboEvents
    {
        /// <summary>
        /// Zeroed by the constructor; none of the event methods read or change it.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// There is one field per event; null means that event has no handler, otherwise its event
        /// method invokes the delegate.
        /// </summary>
        public DImageComboEvents_ChangeEventHandler m_ChangeDelegate;
        public DImageComboEvents_DropdownEventHandler m_DropdownDelegate;
        public DImageComboEvents_ClickEventHandler m_ClickDelegate;
        public DImageComboEvents_KeyDownEventHandler m_KeyDownDelegate;
        public DImageComboEvents_KeyUpEventHandler m_KeyUpDelegate;
        public DImageComboEvents_KeyPressEventHandler m_KeyPressDelegate;
        public DImageComboEvents_OLEStartDragEventHandler m_OLEStartDragDelegate;
        public DImageComboEvents_OLEGiveFeedbackEventHandler m_OLEGiveFeedbackDelegate;
        public DImageComboEvents_OLESetDataEventHandler m_OLESetDataDelegate;
        public DImageComboEvents_OLECompleteDragEventHandler m_OLECompleteDragDelegate;
        public DImageComboEvents_OLEDragOverEventHandler m_OLEDragOverDelegate;
        public DImageComboEvents_OLEDragDropEventHandler m_OLEDragDropDelegate;

        /// <summary>
        /// Parameterless events just call the delegate; with no handler the call returns having
        /// done nothing.
        /// </summary>
        public void Change()
        {
            if (this.m_ChangeDelegate != null)
            {
                this.m_ChangeDelegate();
            }
        }

        public void Dropdown()
        {
            if (this.m_DropdownDelegate != null)
            {
                this.m_DropdownDelegate();
            }
        }

        public void Click()
        {
            if (this.m_ClickDelegate != null)
            {
                this.m_ClickDelegate();
            }
        }

        /// <summary>
        /// Both values are passed by value, so changes a handler makes are not seen by the caller.
        /// </summary>
        public void KeyDown(short a, short b)
        {
            if (this.m_KeyDownDelegate != null)
            {
                this.m_KeyDownDelegate(a, b);
            }
        }

        public void KeyUp(short a, short b)
        {
            if (this.m_KeyUpDelegate != null)
            {
                this.m_KeyUpDelegate(a, b);
            }
        }

        /// <summary>
        /// The value goes to the handler by reference, so a handler can overwrite it and the caller
        /// gets the new value; without a handler it comes back unchanged.
        /// </summary>
        public void KeyPress(ref short a)
        {
            if (this.m_KeyPressDelegate != null)
            {
                this.m_KeyPressDelegate(ref a);
            }
        }

        /// <summary>
        /// Drag-and-drop events pass every argument by reference, so a handler may replace the data
        /// object or adjust the integer in place.
        /// </summary>
        public void OLEStartDrag(ref DataObject a, ref int b)
        {
            if (this.m_OLEStartDragDelegate != null)
            {
                this.m_OLEStartDragDelegate(ref a, ref b);
            }
        }

        public void OLEGiveFeedback(ref int a, ref bool b)
        {
            if (this.m_OLEGiveFeedbackDelegate != null)
            {
                this.m_OLEGiveFeedbackDelegate(ref a, ref b);
            }
        }

        public void OLESetData(ref DataObject a, ref short b)
        {
            if (this.m_OLESetDataDelegate != null)
            {
                this.m_OLESetDataDelegate(ref a, ref b);
            }
        }

        public void OLECompleteDrag(ref int a)
        {
            if (this.m_OLECompleteDragDelegate != null)
            {
                this.m_OLECompleteDragDelegate(ref a);
            }
        }

        /// <summary>
        /// All seven arguments pass through by reference in order, so any that a handler changes
        /// are visible to the caller afterwards.
        /// </summary>
        public void OLEDragOver(ref DataObject a, ref int b, ref short c, ref short d, ref float e, ref float f, ref short g)
        {
            if (this.m_OLEDragOverDelegate != null)
            {
                this.m_OLEDragOverDelegate(ref a, ref b, ref c, ref d, ref e, ref f, ref g);
            }
        }

        public void OLEDragDrop(ref DataObject a, ref int b, ref short c, ref short d, ref float e, ref float f)
        {
            if (this.m_OLEDragDropDelegate != null)
            {
                this.m_OLEDragDropDelegate(ref a, ref b, ref c, ref d, ref e, ref f);
            }
        }

        /// <summary>
        /// Sets the cookie to 0 and each delegate to null, matching the runtime defaults.
        /// </summary>
        internal DImageComboEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ChangeDelegate = null;
            this.m_DropdownDelegate = null;
            this.m_ClickDelegate = null;
            this.m_KeyDownDelegate = null;
            this.m_KeyUpDelegate = null;
            this.m_KeyPressDelegate = null;
            this.m_OLEStartDragDelegate = null;
            this.m_OLEGiveFeedbackDelegate = null;
            this.m_OLESetDataDelegate = null;
            this.m_OLECompleteDragDelegate = null;
            this.m_OLEDragOverDelegate = null;
            this.m_OLEDragDropDelegate = null;
        }
    }
}
