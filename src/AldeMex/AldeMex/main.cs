/*
 * Declares two COM interop types for one component: a hidden interface and a creatable coclass
 * proxy with the same member names, signatures and DispIds. Both pass calls to unmanaged code. The
 * interface goes through COM, and the class uses extern InternalCall methods that the runtime
 * routes to the COM object. Init receives the Visual Studio automation objects (DTE2, AddIn), two
 * CAppSettings objects, a DAO workspace and two marker engines as interface pointers. Other
 * methods then take pane numbers as ref shorts and text documents as interface references. Every
 * parameter is by ref, so the COM side can overwrite the caller's variables.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AldeMex
{
    /// <summary>
    /// FHidden keeps this interface out of type-library browsers. The GUID identifies it to COM, so
    /// changing it would break the binding to the component.
    /// </summary>
    [ComImport]
    [Guid("A33C2B46-2416-41F1-A9BD-3F6565D857D6")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface CExtFind___v0
    {
        /// <summary>
        /// CommandID and PaneNo are both in/out, so variables passed by the caller may hold
        /// different values after the call.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In, Out] ref int CommandID, [In, Out] ref short PaneNo);
        /// <summary>
        /// Each object argument is marshalled as a COM interface pointer, and EmptyGrid is the only
        /// value-type argument. Because all of them are ref, the component may replace any of them,
        /// including the caller's DTE2 reference.
        /// </summary>
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init(
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref EnvDTE80.DTE2 DTEObject, 
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref EnvDTE.AddIn AddInObject, 
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref DraraRen.CAppSettings AppSettingsObject_HKCU, 
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref DraraRen.CAppSettings AppSettingsObject_HKLM, 
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref DAO.Workspace csWorkspace, 
            [In, Out] ref bool EmptyGrid, 
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerOne,
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerTwo
        );
        /// <summary>
        /// PaneNo defaults to 0 when omitted, while ShowFindDialog uses -1 as its default.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ColorResultPaneIsChanged([Optional, DefaultParameterValue((Int16)0), In, Out] ref short PaneNo);
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetHighlightSettings(
            [In, Out] ref bool bMarkersExtFind, 
            [In, Out] ref short iPane
        );
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RestorePositions();
        /// <summary>
        /// The default of -1 applies only when the caller leaves PaneNo out.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowFindDialog([Optional, DefaultParameterValue((Int16)(-1)), In, Out] ref short PaneNo);
        /// <summary>
        /// Both arguments are in/out. The caller supplies the pane and a bool that, as named,
        /// widens the search to the whole solution.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SearchUnattended([In, Out] ref short PaneNo, [In, Out] ref bool bSearchEntireSol);
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowResults([In, Out] ref short WhichOne);
        /// <summary>
        /// Returns an EnvDTE.Window interface pointer for the pane number passed in.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject([In, Out] ref short PaneNo);
        /// <summary>
        /// WhichOne selects the pane to test. The bool comes back from the COM side.
        /// </summary>
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsVisible([In, Out] ref short WhichOne);
        /// <summary>
        /// Takes the text document as an interface pointer, by ref, so the component could swap the
        /// caller's reference.
        /// </summary>
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ClearMarkers(
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref EnvDTE.TextDocument tdX
        );
        /// <summary>
        /// The DispIds jump from 1610809361 to 1610809368 here. They must match the component's own
        /// numbers and should not be made consecutive.
        /// </summary>
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInTextDocument(
            [MarshalAs(UnmanagedType.Interface), In, Out] 
            ref EnvDTE.TextDocument tdX
        );
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInActiveTextDocument();
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateVisuals();
    }

    [ComImport]
    [Guid("0ACFB87E-67F6-40CA-B736-EEBCE7B07B67")]
    [ComSourceInterfaces("AldeMex.__CExtFind\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public partial class CExtFindClass : _CExtFind, CExtFind, __CExtFind_Event
    {
        /// <summary>
        /// The class members repeat the interface's DispIds exactly, and the two must be kept in
        /// step when either one changes.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExecuteCommand(
            [In, Out] ref int CommandID, 
            [In, Out] ref short PaneNo
        );
        /// <summary>
        /// Unlike the interface, the object parameters here carry no In/Out attributes. As ref
        /// parameters they are still marshalled both in and out by default, so behaviour matches
        /// the interface.
        /// </summary>
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init(
            [MarshalAs(UnmanagedType.Interface)] 
            ref EnvDTE80.DTE2 DTEObject, 
            [MarshalAs(UnmanagedType.Interface)] 
            ref EnvDTE.AddIn AddInObject, 
            [MarshalAs(UnmanagedType.Interface)] 
            ref DraraRen.CAppSettings AppSettingsObject_HKCU, 
            [MarshalAs(UnmanagedType.Interface)] 
            ref DraraRen.CAppSettings AppSettingsObject_HKLM, 
            [MarshalAs(UnmanagedType.Interface)] 
            ref DAO.Workspace csWorkspace, 
            [In, Out] ref bool EmptyGrid,
            [MarshalAs(UnmanagedType.Interface)] 
            ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerOne,
            [MarshalAs(UnmanagedType.Interface)] 
            ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServerTwo
        );
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ColorResultPaneIsChanged([Optional, DefaultParameterValue((Int16)0), In, Out] ref short PaneNo);
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ResetHighlightSettings(
            [In, Out] ref bool bMarkersExtFind, 
            [In, Out] ref short iPane
        );
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RestorePositions();
        /// <summary>
        /// Same default of -1 as the interface declaration. If the two defaults differed, callers
        /// would get different results depending on which type they call through.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowFindDialog([Optional, DefaultParameterValue((Int16)(-1)), In, Out] ref short PaneNo);
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SearchUnattended([In, Out] ref short PaneNo, [In, Out] ref bool bSearchEntireSol);
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowResults([In, Out] ref short WhichOne);
        /// <summary>
        /// The window is returned as a COM interface pointer wrapped for managed use.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject([In, Out] ref short PaneNo);
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsVisible([In, Out] ref short WhichOne);
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ClearMarkers(
            [MarshalAs(UnmanagedType.Interface)] 
            ref EnvDTE.TextDocument tdX
        );
        [DispId(1610809368)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MarkAllInTextDocument(
            [MarshalAs(UnmanagedType.Interface)] 
            ref EnvDTE.TextDocument tdX
        );
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MarkAllInActiveTextDocument();
        /// <summary>
        /// UpdateVisuals carries the highest DispId, 1610809370, which is the same on both types.
        /// </summary>
        [DispId(1610809370)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateVisuals();
    }
}
