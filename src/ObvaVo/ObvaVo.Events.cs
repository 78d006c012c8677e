// The event interfaces, delegates and event declarations that these providers and sink helpers
// implement; the ObvaVo ones have the shapes of the SynoLia ones, with the IIDs their providers
// ask the connection point for.
namespace ObvaVo
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using GridEX20;

    /// <summary>
    /// A dispatch-only source interface with two events: the component picks FindMenuPopupAsked or
    /// SelectInCode by DispId 1 or 2 in its Invoke call. These ids must not change even if the
    /// members are reordered.
    /// </summary>
    [ComImport, Guid("E7C49C89-D115-45DF-9367-6D5F3E3C2308"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short)4240)]
    public interface __CBrowser
    {
        /// <summary>
        /// Every argument is [In, Out] by reference, so values that a handler sets, such as
        /// CanRefresh or HitExtraInfo, go back to the component after the handler returns.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        /// <summary>
        /// Line is [In] and passed by value: a handler receives the number but cannot hand a
        /// changed one back.
        /// </summary>
        [PreserveSig, DispId(2)]
        void SelectInCode([In] int Line);
    }

    /// <summary>
    /// Mirrors the dispinterface member's seven by-reference parameters in order. ComVisible(false)
    /// keeps it out of COM.
    /// </summary>
    [ComVisible(false)] public delegate void __CBrowser_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __CBrowser_SelectInCodeEventHandler([In] int Line);

    /// <summary>
    /// The managed events of the source interface __CBrowser; the runtime hands each subscription
    /// to __CBrowser_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CBrowser), typeof(__CBrowser_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("3C1B8E52-6F0A-4D7E-9B24-81E5A0C7D3F6")]
    public interface __CBrowser_Event
    {
        event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    internal sealed partial class __CBrowser_EventProvider
    {
        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // lock(this) makes the null check and the clearing below one step. Two threads running
            // this clean-up cannot both pass the check and unadvise the same cookies twice.
            lock (this)
            {
                // A null connection point leaves nothing to unadvise or release. Once a first run
                // has set it to null below, every later call returns here.
                if (m_ConnectionPoint == null)
                    return;
                // Unadvise names a sink by the cookie that IConnectionPoint.Advise returned for
                // it, passed here from each helper's m_dwCookie. After it, the component stops
                // calling that helper. These calls go through m_ConnectionPoint, so they must all
                // come before the release below.
                foreach (__CBrowser_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                // Drops the wrapper's reference to the connection point. Once that count reaches
                // zero the wrapper can no longer make calls, which is why this comes after every
                // Unadvise.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                // Clearing both fields marks the clean-up as done, so the check above ends any
                // later run. It also drops helpers whose cookies no longer name an advised sink.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// A dispatch-only source interface with nine events, DispIds 1 to 9 in declaration order,
    /// which the component's Invoke calls use to pick each one.
    /// </summary>
    [ComImport, Guid("04CA98E8-287A-49A7-AF32-6E2382C1BECC"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short)4240)]
    public interface __DocBookmarks
    {
        /// <summary>
        /// Takes five of the browser event's seven arguments, without Docked and CanRefresh, so a
        /// handler written for __CBrowser_FindMenuPopupAskedEventHandler cannot be attached here.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
        [PreserveSig, DispId(2)]
        void FindNewAsked();
        /// <summary>
        /// GridExControl arrives as an IDispatch object by reference. A handler sees a plain
        /// object, reaches its members by a cast or late binding, and may replace the reference
        /// that goes back.
        /// </summary>
        [PreserveSig, DispId(3)]
        void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
        [PreserveSig, DispId(4)]
        void NewFindBmk();
        [PreserveSig, DispId(5)]
        void Refresh();
        [PreserveSig, DispId(6)]
        void CollapseAll();
        [PreserveSig, DispId(7)]
        void ExpandAll();
        /// <summary>
        /// bState is [In, Out], so a handler can flip it and the component reads the changed value.
        /// </summary>
        [PreserveSig, DispId(8)]
        void Highlight([In, Out] ref bool bState);
        [PreserveSig, DispId(9)]
        void ClearAll();
    }

    [ComVisible(false)] public delegate void __DocBookmarks_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
    [ComVisible(false)] public delegate void __DocBookmarks_FindNewAskedEventHandler();
    [ComVisible(false)] public delegate void __DocBookmarks_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
    [ComVisible(false)] public delegate void __DocBookmarks_NewFindBmkEventHandler();
    [ComVisible(false)] public delegate void __DocBookmarks_RefreshEventHandler();
    [ComVisible(false)] public delegate void __DocBookmarks_CollapseAllEventHandler();
    [ComVisible(false)] public delegate void __DocBookmarks_ExpandAllEventHandler();
    [ComVisible(false)] public delegate void __DocBookmarks_HighlightEventHandler([In, Out] ref bool bState);
    [ComVisible(false)] public delegate void __DocBookmarks_ClearAllEventHandler();

    /// <summary>
    /// The managed events of the source interface __DocBookmarks; the runtime hands each subscription
    /// to __DocBookmarks_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocBookmarks), typeof(__DocBookmarks_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocBookmarks_Event
    {
        event __DocBookmarks_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocBookmarks_FindNewAskedEventHandler FindNewAsked;
        event __DocBookmarks_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocBookmarks_NewFindBmkEventHandler NewFindBmk;
        event __DocBookmarks_RefreshEventHandler Refresh;
        event __DocBookmarks_CollapseAllEventHandler CollapseAll;
        event __DocBookmarks_ExpandAllEventHandler ExpandAll;
        event __DocBookmarks_HighlightEventHandler Highlight;
        event __DocBookmarks_ClearAllEventHandler ClearAll;
    }

    internal sealed partial class __DocBookmarks_EventProvider
    {
        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // Same locked check-then-clear as the __CBrowser provider's clean-up: a second run
            // finds m_ConnectionPoint null and returns.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                // Every __DocBookmarks sink is unadvised by its cookie before the connection point
                // is released below.
                foreach (__DocBookmarks_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}

namespace SynoLia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The managed events of the source interface __CBrowser; the runtime hands each subscription
    /// to __CBrowser_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__CBrowser), typeof(__CBrowser_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("5D9990F0-CC6A-4AD0-B6B3-93B4B72ADCA3")]
    public interface __CBrowser_Event
    {
        event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __CBrowser_SelectInCodeEventHandler SelectInCode;
    }

    internal sealed partial class __CBrowser_EventProvider
    {
        /// <summary>
        /// Implements the event interface explicitly: an add or remove that reaches this provider
        /// through __CBrowser_Event runs add_FindMenuPopupAsked or remove_FindMenuPopupAsked.
        /// </summary>
        event __CBrowser_FindMenuPopupAskedEventHandler __CBrowser_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        /// <summary>
        /// SelectInCode is routed the same way, to add_SelectInCode and remove_SelectInCode.
        /// </summary>
        event __CBrowser_SelectInCodeEventHandler __CBrowser_Event.SelectInCode { add { add_SelectInCode(value); } remove { remove_SelectInCode(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // Locks this provider so that only one run passes the null check. That run unadvises
            // every remaining helper's cookie and then releases the connection point.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (__CBrowser_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }

    /// <summary>
    /// The managed events of the source interface __DocBookmarks; the runtime hands each subscription
    /// to __DocBookmarks_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(__DocBookmarks), typeof(__DocBookmarks_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocBookmarks_Event
    {
        event __DocBookmarks_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        event __DocBookmarks_FindNewAskedEventHandler FindNewAsked;
        event __DocBookmarks_FindSelectInCodeEventHandler FindSelectInCode;
        event __DocBookmarks_NewFindBmkEventHandler NewFindBmk;
        event __DocBookmarks_RefreshEventHandler Refresh;
        event __DocBookmarks_CollapseAllEventHandler CollapseAll;
        event __DocBookmarks_ExpandAllEventHandler ExpandAll;
        event __DocBookmarks_HighlightEventHandler Highlight;
        event __DocBookmarks_ClearAllEventHandler ClearAll;
    }

    internal sealed partial class __DocBookmarks_EventProvider
    {
        /// <summary>
        /// Each of the nine __DocBookmarks_Event events is implemented explicitly and forwarded to
        /// the provider's add_ and remove_ method of the same name. An event added to
        /// __DocBookmarks_Event must get a matching line here, or the provider no longer implements
        /// the interface.
        /// </summary>
        event __DocBookmarks_FindMenuPopupAskedEventHandler __DocBookmarks_Event.FindMenuPopupAsked { add { add_FindMenuPopupAsked(value); } remove { remove_FindMenuPopupAsked(value); } }
        event __DocBookmarks_FindNewAskedEventHandler __DocBookmarks_Event.FindNewAsked { add { add_FindNewAsked(value); } remove { remove_FindNewAsked(value); } }
        event __DocBookmarks_FindSelectInCodeEventHandler __DocBookmarks_Event.FindSelectInCode { add { add_FindSelectInCode(value); } remove { remove_FindSelectInCode(value); } }
        event __DocBookmarks_NewFindBmkEventHandler __DocBookmarks_Event.NewFindBmk { add { add_NewFindBmk(value); } remove { remove_NewFindBmk(value); } }
        event __DocBookmarks_RefreshEventHandler __DocBookmarks_Event.Refresh { add { add_Refresh(value); } remove { remove_Refresh(value); } }
        event __DocBookmarks_CollapseAllEventHandler __DocBookmarks_Event.CollapseAll { add { add_CollapseAll(value); } remove { remove_CollapseAll(value); } }
        event __DocBookmarks_ExpandAllEventHandler __DocBookmarks_Event.ExpandAll { add { add_ExpandAll(value); } remove { remove_ExpandAll(value); } }
        event __DocBookmarks_HighlightEventHandler __DocBookmarks_Event.Highlight { add { add_Highlight(value); } remove { remove_Highlight(value); } }
        event __DocBookmarks_ClearAllEventHandler __DocBookmarks_Event.ClearAll { add { add_ClearAll(value); } remove { remove_ClearAll(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            // Locked like the other providers' clean-up. If the helper list is empty, the loop
            // runs zero times and only the release of the connection point follows.
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                foreach (__DocBookmarks_SinkHelper helper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
