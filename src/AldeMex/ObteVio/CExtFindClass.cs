    /*
     * Exposes a creatable COM class to managed code: every method is an extern declaration with no
     * managed body, so each call goes through the runtime-callable wrapper to the registered COM
     * object with the given class GUID and is matched by its DispId. With ClassInterfaceType.None
     * no class interface is generated, so callers reach the members through the implemented
     * _CExtFind and CExtFind interfaces. ComSourceInterfaces lets managed handlers subscribe to
     * the object's __CExtFind event interface. Arguments passed by ref, or marked In and Out, are
     * marshaled both ways, so the COM side can change the caller's variables.
     */
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;

    namespace ObteVio
    {
        [ComImport]
        [TypeLibType(TypeLibTypeFlags.FCanCreate)]
        [ComSourceInterfaces("ObteVio.__CExtFind\0\0")]
        [Guid("EE6160D7-B70E-4059-A312-3A99DCEC07B7")]
        [ClassInterface(ClassInterfaceType.None)]
        public partial class CExtFindClass : _CExtFind, CExtFind, __CExtFind_Event
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809362)]
            public virtual extern void ExecuteCommand([In, Out] ref int CommandID, [In, Out] ref short PaneNo);

            /// <summary>
            /// Hands the COM object the environment, the add-in, two settings objects, a DAO
            /// workspace and two marker engines, all as interface pointers; EmptyGrid is the only
            /// value-type argument and may come back changed.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809363)]
            public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject,
                [MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject,
                [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU,
                [MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM,
                [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace,
                [In, Out] ref bool EmptyGrid,
                [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerOne,
                [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerTwo);

            /// <summary>
            /// If PaneNo is omitted, 0 is passed.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809364)]
            public virtual extern void ColorResultPaneIsChanged([In, Out, Optional, DefaultParameterValue((short)0)] ref short PaneNo);

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809365)]
            public virtual extern void ResetHighlightSettings([In, Out] ref bool bMarkersExtFind, [In, Out] ref short iPane);

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809366)]
            public virtual extern void RestorePositions();

            /// <summary>
            /// If PaneNo is omitted, -1 is passed, unlike the 0 default of
            /// ColorResultPaneIsChanged.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809367)]
            public virtual extern void ShowFindDialog([In, Out, Optional, DefaultParameterValue((short)(-1))] ref short PaneNo);

            /// <summary>
            /// Same -1 default for an omitted PaneNo as ShowFindDialog.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809368)]
            public virtual extern void SearchLocally([In, Out, Optional, DefaultParameterValue((short)(-1))] ref short PaneNo);

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809369)]
            public virtual extern void Shutdown();

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809370)]
            public virtual extern void ShowResults([In, Out] ref short WhichOne);

            /// <summary>
            /// The returned COM interface pointer is marshaled as an EnvDTE Window for the given
            /// pane.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809371)]
            [return: MarshalAs(UnmanagedType.Interface)]
            public virtual extern Window WindowObject([In, Out] ref short PaneNo);

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809372)]
            public virtual extern bool IsVisible([In, Out] ref short WhichOne);

            /// <summary>
            /// The document goes by reference as an interface pointer, so the COM side may replace
            /// the caller's reference.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809373)]
            public virtual extern void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref TextDocument tdX);

            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809380)]
            public virtual extern void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref TextDocument tdX);

            /// <summary>
            /// Takes no document argument, unlike MarkAllInTextDocument, which marks the document
            /// it is passed.
            /// </summary>
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610809381)]
            public virtual extern void MarkAllInActiveTextDocument();
        }
    }
