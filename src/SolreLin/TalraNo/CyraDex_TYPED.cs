/*
 * Declares managed views of a COM type library's objects so managed code can drive two analyzer
 * components and receive their notifications. Calls go from managed code through the two dual
 * interfaces, _CXmlAnalyzer and _DocXMLAnalyzer, to the COM object that implements them; the
 * runtime routes each call into that object, which is why every member carries InternalCall and
 * has no body. Notifications flow the other way through the dispatch-only interfaces
 * __CXmlAnalyzer and __DocXMLAnalyzer, and the delegates declared after each one match its methods
 * one for one. Nothing here holds state, but every GUID and dispatch ID must match the registered
 * type library, or the runtime cannot bind these declarations to the real object.
 */
namespace TalraNo
{


    /// <summary>
    /// FDual and FDispatchable let callers reach these members either through vtable slots or
    /// through IDispatch, and FNonExtensible limits late binding to the listed members. A ComImport
    /// interface without an InterfaceType attribute is treated as dual, so early-bound calls use
    /// slots in declaration order. Reordering, inserting or removing members here shifts every
    /// later slot and sends calls to the wrong native method.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.GuidAttribute("F99E90EB-B106-47AA-8FA3-894AEADAE8F4")]
    public interface _CXmlAnalyzer
    {
        
        /// <summary>
        /// Every argument is passed by reference. The seven object arguments cross as interface
        /// pointers, and EmptyGrid is marked In and Out, so the COM side can write a new value back
        /// into the caller's variable. The two CAppSettings objects are separate parameters of the
        /// same type, so their order in the call decides which settings object the component
        /// receives under each name.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE80.DTE2 DTEObject, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE.AddIn AddInObject, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DraraRen.CAppSettings AppSettingsObject_HKCU, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DraraRen.CAppSettings AppSettingsObject_HKLM, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DAO.Workspace WorkspaceObject, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DAO.Database TeamDB, [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::DAO.Database PersonalDB, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool EmptyGrid);
        
        /// <summary>
        /// Takes and returns nothing. Its dispatch ID is one above Init's, but late-bound callers
        /// find members by these numbers, not by position.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Shutdown();
        
        /// <summary>
        /// With default COM interop marshaling, the bool result crosses as a VARIANT_BOOL and is
        /// converted to a managed bool on return.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsVisible();
        
        /// <summary>
        /// The dispatch IDs jump from 1610809346 to 1610809350 at this member. Keep the numbers
        /// exactly as written and do not renumber them to close the gap. CommandID is In and Out,
        /// so after the call the caller's int may hold a value the component wrote back.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ExecuteCommand([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int CommandID);
        
        /// <summary>
        /// Parameterless call whose dispatch ID continues directly from ExecuteCommand's.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RestorePositions();
        
        /// <summary>
        /// Parameterless call with dispatch ID 1610809352, the next number after RestorePositions.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ShowResults();
        
        /// <summary>
        /// The result crosses as an interface pointer and is typed as an EnvDTE.Window, so the
        /// caller gets an object it can use through that interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        global::EnvDTE.Window WindowObject();
        
        /// <summary>
        /// Parameterless call with dispatch ID 1610809354.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Find();
        
        /// <summary>
        /// The dispatch ID jumps again here, from 1610809354 to 1610809358. Like the gap above, it
        /// is part of the binding contract with the type library.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809358)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void UpdateVisuals();
    }

    /// <summary>
    /// Carries the same dual, hidden, non-extensible flags as _CXmlAnalyzer under its own GUID.
    /// Dispatch IDs are scoped to one interface, so restarting at 1610809344 does not clash with
    /// _CXmlAnalyzer. Member order is again the vtable layout, so it must not change.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.GuidAttribute("2F237CAD-7603-49BC-9C3B-1D71433D7A2D")]
    public interface _DocXMLAnalyzer
    {
        
        /// <summary>
        /// Parameterless call. It is the first vtable slot of this interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ChangeGroupByBoxVisible();
        
        /// <summary>
        /// ColIndex is a 16-bit short, so only values from -32768 to 32767 can be passed. Being In
        /// and Out, it may come back changed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GroupByThisColumn([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref short ColIndex);
        
        /// <summary>
        /// The bool result crosses as a VARIANT_BOOL under default COM marshaling.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool IsGridRecordSelected();
        
        /// <summary>
        /// LayoutName crosses as a BSTR in both directions, so the component may replace the
        /// caller's string. EmptyGrid is Optional with a declared default of true. If a caller
        /// leaves the argument out, true is what the component receives.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void LoadLayout([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string LayoutName, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.OptionalAttribute()] [global::System.Runtime.InteropServices.DefaultParameterValueAttribute(true)] ref bool EmptyGrid);
        
        /// <summary>
        /// Both strings are BSTRs passed by reference with In and Out. After the call, Title and
        /// Header in the caller may hold whatever the component wrote into them.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void PrintPreview([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Title, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string Header);
        
        /// <summary>
        /// Parameterless call with dispatch ID 1610809349.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RefetchGridEx();
        
        /// <summary>
        /// GroupIndex is a 16-bit short passed In and Out. It follows the same range and write-back
        /// rules as ColIndex in GroupByThisColumn.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void RemoveGroup([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref short GroupIndex);
        
        /// <summary>
        /// Parameterless call with dispatch ID 1610809351.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Resize();
        
        /// <summary>
        /// Takes no layout name. LoadLayout, by contrast, takes one by reference.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SaveLayout();
        
        /// <summary>
        /// Returns an int and takes SearchedWord as an In and Out BSTR, so both the result and the
        /// caller's string can carry information back.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int SelectInCode([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string SearchedWord);
        
        /// <summary>
        /// The three Grid_ members here have consecutive dispatch IDs 1610809354 to 1610809356 and
        /// take no arguments.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Grid_GroupBy();
        
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Grid_ShowFields();
        
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809356)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Grid_Sort();
        
        /// <summary>
        /// The dispatch IDs jump from 1610809356 to 1610809366 here. ExpandedState is a bool passed
        /// In and Out as a VARIANT_BOOL, so the caller's flag may be overwritten.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809366)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GridSetGroupExpandedState([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool ExpandedState);
        
        /// <summary>
        /// The BSTR result is converted to a managed string on return. Its contents are whatever
        /// the component builds.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809370)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string GetGridVisibleColumns();
        
        /// <summary>
        /// isVS11 is a bool passed In and Out, following the same write-back rule as the other
        /// by-ref flags.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809384)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SetToolbarSkin([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool isVS11);
        
        /// <summary>
        /// The last two members, at dispatch IDs 1610809398 and 1610809399, are parameterless. They
        /// are also the last vtable slots, so new members added before them would shift these
        /// calls.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809398)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void UpdateGridVisuals();
        
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809399)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void UpdateCommandbarVisuals();
    }

    /// <summary>
    /// InterfaceIsIDispatch means every call goes through IDispatch.Invoke by dispatch ID, not
    /// through vtable slots. Member order therefore does not matter here, but the IDs 1 and 2 do.
    /// The type-library flags omit FDual, matching that dispatch-only layout.
    /// </summary>
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.GuidAttribute("1A1F1B14-6669-4394-A4B1-F56BE93D16AC")]
    public interface __CXmlAnalyzer
    {
        
        /// <summary>
        /// PreserveSig keeps the signature as declared instead of turning a returned HRESULT into
        /// an exception. All seven parameters are In and Out by reference, so a receiver can write
        /// values such as CanRefresh or HitExtraInfo back to the component during the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void FindMenuPopupAsked([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref global::GridEX20.jgexHitTestConstants iHitTest, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool Docked, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool GroupByBoxVisible, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int RowCount, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool IsRowSelected, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool CanRefresh, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string HitExtraInfo);
        
        /// <summary>
        /// Line is marked In only and passed by value, so this notification carries one int one way
        /// and nothing returns to the component.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SelectInCode([global::System.Runtime.InteropServices.InAttribute()] int Line);
    }

    /// <summary>
    /// Matches FindMenuPopupAsked on __CXmlAnalyzer parameter for parameter, including all seven
    /// ref parameters. A handler's assignments therefore reach the same variables.
    /// ComVisible(false) keeps the delegate out of what this assembly exposes to COM.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CXmlAnalyzer_FindMenuPopupAskedEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref global::GridEX20.jgexHitTestConstants iHitTest, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool Docked, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool GroupByBoxVisible, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int RowCount, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool IsRowSelected, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool CanRefresh, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string HitExtraInfo);

    /// <summary>
    /// Matches __CXmlAnalyzer.SelectInCode, with a single int taken by value.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __CXmlAnalyzer_SelectInCodeEventHandler([global::System.Runtime.InteropServices.InAttribute()] int Line);

    /// <summary>
    /// Another dispatch-only interface, whose eight members use consecutive dispatch IDs 1 through
    /// 8. As with __CXmlAnalyzer, calls arrive by ID through IDispatch, so those numbers, not
    /// member order, are what must match the type library.
    /// </summary>
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.GuidAttribute("6D3A5DF1-42D5-40A1-8B3B-E00C87FD5675")]
    public interface __DocXMLAnalyzer
    {
        
        /// <summary>
        /// Shares its name and dispatch ID 1 with the __CXmlAnalyzer method but takes five
        /// parameters instead of seven. Docked and CanRefresh are absent. Handlers for the two
        /// interfaces are therefore not interchangeable.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void FindMenuPopupAsked([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref global::GridEX20.jgexHitTestConstants iHitTest, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool GroupByBoxVisible, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int RowCount, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool IsRowSelected, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string HitExtraInfo);
        
        /// <summary>
        /// The parameterless members at IDs 2, 4, 5, 6, 7 and 8 carry no data. Each call only
        /// signals that the named action was requested.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void FindNewAsked();
        
        /// <summary>
        /// GridExControl crosses as an IDispatch pointer in both directions. The receiver gets a
        /// late-bound object and may hand a different one back through the ref parameter.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void FindSelectInCode([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object GridExControl);
        
        /// <summary>
        /// Parameterless notification at dispatch ID 4.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void NewXmlAnalysis();
        
        /// <summary>
        /// Parameterless notification at dispatch ID 5.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Refresh();
        
        /// <summary>
        /// Parameterless notification at dispatch ID 6.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(6)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void CollapseAll();
        
        /// <summary>
        /// Parameterless notification at dispatch ID 7.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(7)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ExpandAll();
        
        /// <summary>
        /// Parameterless notification at dispatch ID 8, the highest ID on this interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(8)]
        [global::System.Runtime.InteropServices.PreserveSigAttribute()]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ClearAll();
    }

    /// <summary>
    /// These delegates are declared alphabetically rather than in dispatch-ID order. Their order in
    /// the file has no effect; each only has to match its method's signature.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_ClearAllEventHandler();

    /// <summary>
    /// Matches CollapseAll, with no parameters.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_CollapseAllEventHandler();

    /// <summary>
    /// Matches ExpandAll, with no parameters.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_ExpandAllEventHandler();

    /// <summary>
    /// Matches the five-parameter FindMenuPopupAsked of __DocXMLAnalyzer, not the seven-parameter
    /// one, so it lacks Docked and CanRefresh.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_FindMenuPopupAskedEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref global::GridEX20.jgexHitTestConstants iHitTest, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool GroupByBoxVisible, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref int RowCount, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] ref bool IsRowSelected, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string HitExtraInfo);

    /// <summary>
    /// Matches FindNewAsked, with no parameters.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_FindNewAskedEventHandler();

    /// <summary>
    /// Keeps the IDispatch marshaling and the In and Out ref on GridExControl, so a handler can
    /// replace the object the component sees.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_FindSelectInCodeEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.OutAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] ref object GridExControl);

    /// <summary>
    /// Matches NewXmlAnalysis, with no parameters.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_NewXmlAnalysisEventHandler();

    /// <summary>
    /// Matches Refresh on __DocXMLAnalyzer, with no parameters.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisible(false)]
    public delegate void __DocXMLAnalyzer_RefreshEventHandler();
}
