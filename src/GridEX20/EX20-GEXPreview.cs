/*
 * Declares .NET bindings for a COM print-preview control. A hidden sink class receives the
 * control's outgoing events and forwards each one to a delegate field when one is set. The coclass
 * wrapper is what managed code creates, and it names the event interface through
 * ComSourceInterfaces. The interface maps page navigation, paging counts, toolbar settings,
 * captions and colour onto dispatch IDs. Calls and property accesses go through the runtime's COM
 * interop, and events come back through the sink.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace GridEX20
{
    /// <summary>
    /// Implements the event interface so the control can call into managed code. Each event method
    /// reads its delegate field and invokes it only when it is non-null, so an event with no
    /// handler attached simply returns instead of throwing NullReferenceException.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __GEXPreview_SinkHelper : __GEXPreview
    {
        /// <summary>
        /// Starts at 0 in the constructor; nothing in this class reads or changes it afterwards.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// There is one delegate field per event method below. Each field stays null until
        /// something assigns a handler, and while it is null the matching event is dropped.
        /// </summary>
        public __GEXPreview_OnCloseClickEventHandler m_OnCloseClickDelegate;

        public __GEXPreview_OnPrintClickEventHandler m_OnPrintClickDelegate;

        public __GEXPreview_BeforePaginatingEventHandler m_BeforePaginatingDelegate;

        public __GEXPreview_AfterPaginatingEventHandler m_AfterPaginatingDelegate;

        public __GEXPreview_ZoomChangedEventHandler m_ZoomChangedDelegate;

        public __GEXPreview_PageChangedEventHandler m_PageChangedDelegate;

        public void OnCloseClick()
        {
            if (m_OnCloseClickDelegate != null)
            {
                m_OnCloseClickDelegate();
            }
        }

        /// <summary>
        /// This is the only event that carries an argument. The value is handed to the handler
        /// unchanged.
        /// </summary>
        public void OnPrintClick(JSRetBoolean a)
        {
            if (m_OnPrintClickDelegate != null)
            {
                m_OnPrintClickDelegate(a);
            }
        }

        public void BeforePaginating()
        {
            if (m_BeforePaginatingDelegate != null)
            {
                m_BeforePaginatingDelegate();
            }
        }

        public void AfterPaginating()
        {
            if (m_AfterPaginatingDelegate != null)
            {
                m_AfterPaginatingDelegate();
            }
        }

        public void ZoomChanged()
        {
            if (m_ZoomChangedDelegate != null)
            {
                m_ZoomChangedDelegate();
            }
        }

        public void PageChanged()
        {
            if (m_PageChangedDelegate != null)
            {
                m_PageChangedDelegate();
            }
        }

        /// <summary>
        /// Because the constructor is internal, only code in this assembly can create a sink. It
        /// assigns each field its default value explicitly, which is the same value the runtime
        /// would give it anyway.
        /// </summary>
        internal __GEXPreview_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnCloseClickDelegate = null;
            m_OnPrintClickDelegate = null;
            m_BeforePaginatingDelegate = null;
            m_AfterPaginatingDelegate = null;
            m_ZoomChangedDelegate = null;
            m_PageChangedDelegate = null;
        }
    }

    [ComSourceInterfaces("GridEX20.__GEXPreview\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("0F7FCEA9-A94B-447A-93FA-37EA81C92698")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    public partial class GEXPreviewClass : _GEXPreview, GEXPreview, __GEXPreview_Event, IObjectSafetyTLB.IObjectSafety
    {
        /// <summary>
        /// Has no managed body: the runtime's COM interop supplies the call and forwards it to the
        /// underlying control. The DispId values match the ones on the interface below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        public virtual extern void NextPage();

        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Repaginate();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809398)]
        public virtual extern void PreviousPage();
        /// <summary>
        /// These two members carry no DispId. They are reached through the IObjectSafety interface
        /// that the class lists among its bases.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetInterfaceSafetyOptions([In] int riid, [In] ref int pdwSupportedOptions, [In] ref int pdwEnabledOptions);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetInterfaceSafetyOptions([In] int riid, [In] int dwOptionsSetMask, [In] int dwEnabledOptions);
    }

    /// <summary>
    /// Member order in this ComImport interface fixes vtable slot positions. Reordering, adding or
    /// removing members would shift every call that comes after the change onto the wrong slot.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("AA6AA4A4-60DC-4178-A62E-242715761989")]
    [ComImport]
    public interface GEXPreview
    {
        /// <summary>
        /// This placeholder reserves slots that are not declared here, so the members that follow
        /// keep their vtable positions. It is not meant to be called.
        /// </summary>
        [SpecialName]
        void _VtblGap7_485();

        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void NextPage();

        [DispId(1610809372)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Repaginate();

        /// <summary>
        /// Has a getter only, so the page count can be read but not assigned from managed code.
        /// </summary>
        [DispId(1745027084)]
        int TotalPages
        {
            [DispId(1745027084)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// The getter and setter share one DispId, which is the usual COM property get/put pair.
        /// </summary>
        [DispId(1745027083)]
        int CurrentPage
        {
            [DispId(1745027083)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027083)]
            [param: In]
            set;
        }

        [DispId(1610809398)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PreviousPage();

        /// <summary>
        /// The font crosses the boundary as a COM interface pointer rather than being copied into a
        /// managed object.
        /// </summary>
        [DispId(1745027082)]
        StdFont ToolbarFont
        {
            [DispId(1745027082)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027082)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(1745027080)]
        jgexZoomConstants Zoom
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027080)]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [DispId(1745027080)]
            set;
        }

        [DispId(1745027079)]
        bool ToolbarVisible
        {
            [DispId(1745027079)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [DispId(1745027079)]
            set;
        }

        /// <summary>
        /// This caption and the two that follow are marshalled as BSTRs in both directions.
        /// </summary>
        [DispId(1745027075)]
        string PageSetupText
        {
            [DispId(1745027075)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027075)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1745027074)]
        string PrintText
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027074)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;

            [DispId(1745027074)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(1745027073)]
        string CloseButtonText
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027073)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;

            [param: In]
            [DispId(1745027073)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Read-only; the window handle is exposed as a 32-bit int rather than IntPtr.
        /// </summary>
        [DispId(1745027072)]
        int hWnd
        {
            [DispId(1745027072)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// A second placeholder that keeps BackColor at its correct slot after the gap.
        /// </summary>
        [SpecialName]
        void _VtblGap511_3();

        /// <summary>
        /// The colour travels as a raw unsigned value tagged with the OLE_COLOR alias. Callers must
        /// convert it to and from a managed colour themselves.
        /// </summary>
        [DispId(1745027127)]
        [ComAliasName("stdole.OLE_COLOR")]
        uint BackColor
        {
            [DispId(1745027127)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: ComAliasName("stdole.OLE_COLOR")]
            get;

            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: ComAliasName("stdole.OLE_COLOR")]
            [DispId(1745027127)]
            [param: In]
            set;
        }
    }
}
