/*
 * Declares the source interfaces that the two analyzers fire, with one delegate per source method,
 * and the managed event interfaces through which handlers attach. Calls arrive by DispId, so
 * member order here does not matter but each DispId must match the component's. Each delegate
 * repeats its source method's parameters, and __CCodeAnalyzer_Event exposes three of them as
 * events. The provider turns each event's add and remove into its add_ and remove_ calls.
 */
namespace LordaRex
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The source interfaces of CCodeAnalyzer and DocCodeAnalyzer, declared from the sink helpers and
    /// event providers in Imports.cs (their IIDs are the ones the providers look up); dispatch-only,
    /// so the DispIds 1 to 3 and 1 to 8 bind each call.
    /// </summary>
    [ComImport, Guid("87A8C441-A5B9-443A-9BA0-2AB863E2D9E2"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CCodeAnalyzer
    {
        /// <summary>
        /// Every argument goes by value, so a handler cannot send changes back, unlike
        /// FindMenuPopupAsked.
        /// </summary>
        [PreserveSig, DispId(1)]
        void MenuPopupAsked(float x, float y, bool isUpdatable, bool hasConstraint, int SecondaryType, bool SpecialFunctionEnabled, bool Ignored, [MarshalAs(UnmanagedType.BStr)] String Description);
        [PreserveSig, DispId(2)]
        void OperationAsked(short Operation, [MarshalAs(UnmanagedType.BStr)] String Param);
        [PreserveSig, DispId(3)]
        void BrowseInCodeAsked([MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem docFile, int StrBegin, int StrEnd);
    }

    [ComImport, Guid("AE2BDC96-9377-4987-93A4-2E2504092AF3"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __DocCodeAnalyzer
    {
        /// <summary>
        /// Each parameter is by ref, the BSTR description too, so the firing component can see a
        /// handler's writes. There is no hasConstraint or Ignored parameter here.
        /// </summary>
        [PreserveSig, DispId(1)]
        void FindMenuPopupAsked(ref float x, ref float y, ref bool isUpdatable, ref int secondaryType, ref bool specialFunctionEnabled, [MarshalAs(UnmanagedType.BStr)] ref String description);
        /// <summary>
        /// docFile arrives as a by-ref IDispatch typed object, not ProjectItem, so handlers must
        /// cast it.
        /// </summary>
        [PreserveSig, DispId(2)]
        void FindSelectInCode([MarshalAs(UnmanagedType.IDispatch)] ref object docFile);
        [PreserveSig, DispId(3)]
        void NewFindCA();
        [PreserveSig, DispId(4)]
        void Refresh();
        [PreserveSig, DispId(5)]
        void CollapseAll();
        [PreserveSig, DispId(6)]
        void ExpandAll();
        [PreserveSig, DispId(7)]
        void Highlight(ref bool Highlight);
        [PreserveSig, DispId(8)]
        void ClearAll();
    }

    /// <summary>
    /// ComVisible(false) keeps the delegates out of exported type libraries. Each one mirrors a
    /// source method parameter for parameter, but without MarshalAs.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeAnalyzer_MenuPopupAskedEventHandler(float x, float y, bool isUpdatable, bool hasConstraint, int SecondaryType, bool SpecialFunctionEnabled, bool Ignored, String Description);
    [ComVisible(false)]
    public delegate void __CCodeAnalyzer_OperationAskedEventHandler(short Operation, String Param);
    [ComVisible(false)]
    public delegate void __CCodeAnalyzer_BrowseInCodeAskedEventHandler(EnvDTE.ProjectItem docFile, int StrBegin, int StrEnd);
    /// <summary>
    /// The ref parameters must stay ref, as in FindMenuPopupAsked, or a handler's writes would no
    /// longer reach the source.
    /// </summary>
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_FindMenuPopupAskedEventHandler(ref float x, ref float y, ref bool isUpdatable, ref int secondaryType, ref bool specialFunctionEnabled, ref String description);
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_FindSelectInCodeEventHandler(ref object docFile);
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_NewFindCAEventHandler();
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_RefreshEventHandler();
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_CollapseAllEventHandler();
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_ExpandAllEventHandler();
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_HighlightEventHandler(ref bool Highlight);
    [ComVisible(false)]
    public delegate void __DocCodeAnalyzer_ClearAllEventHandler();

    /// <summary>
    /// The event interfaces that the event providers name. The 2K5 CodeAnalyzer subscribes to the
    /// analyzer's events; Mono has no event providers, it calls the component's own implementation of
    /// this interface, found by the Guid. No caller subscribes to the document analyzer's events, so it
    /// declares none.
    /// </summary>
    [ComEventInterface(typeof(__CCodeAnalyzer), typeof(__CCodeAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("54B0AFA1-A67D-4767-A8A8-D367A07FF357")]
    public interface __CCodeAnalyzer_Event
    {
        /// <summary>
        /// The events bear the names of the source methods with DispIds 1 to 3.
        /// </summary>
        event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
    }

    internal sealed partial class __CCodeAnalyzer_EventProvider
    {
        /// <summary>
        /// Each explicit event passes a subscribe or unsubscribe on to the provider's add_ or
        /// remove_ method for that event.
        /// </summary>
        event __CCodeAnalyzer_MenuPopupAskedEventHandler __CCodeAnalyzer_Event.MenuPopupAsked { add { add_MenuPopupAsked(value); } remove { remove_MenuPopupAsked(value); } }
        event __CCodeAnalyzer_OperationAskedEventHandler __CCodeAnalyzer_Event.OperationAsked { add { add_OperationAsked(value); } remove { remove_OperationAsked(value); } }
        event __CCodeAnalyzer_BrowseInCodeAskedEventHandler __CCodeAnalyzer_Event.BrowseInCodeAsked { add { add_BrowseInCodeAsked(value); } remove { remove_BrowseInCodeAsked(value); } }
    }

    /// <summary>
    /// The attribute still names the source interface and its provider, but since no events are
    /// declared, nothing can subscribe through it.
    /// </summary>
    [ComEventInterface(typeof(__DocCodeAnalyzer), typeof(__DocCodeAnalyzer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __DocCodeAnalyzer_Event
    {
    }
}
