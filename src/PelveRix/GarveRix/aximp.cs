/*
 * Declares managed wrappers for four COM coclasses, one dual COM interface and an enum, so that
 * .NET code can drive tool windows implemented in a COM component. None of the wrappers holds
 * managed state or logic: the runtime routes every call to the COM object, and any state lives
 * inside that object. Each of the three window coclasses exposes the same lifecycle set. That set
 * includes an Init that takes the automation root, the add-in, two settings objects and a DAO
 * workspace, then visibility, command, layout and result members, and each class adds one
 * window-specific operation. DocCrossRefsClass carries the grid operations, and its SelectInCode
 * uses OutputType to tell the component which kind of output a search belongs to.
 */
namespace GarveRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;

    /// <summary>
    /// Coclass for the reference browser tool window. Calls go to the COM object whose class ID is
    /// in the Guid, so the Guid must match the registered component. Every member here must carry
    /// the same DispId as the matching _CBrowser member.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("AFEEF1E0-3A58-4F1B-83C2-47EC6DB0D9DA")]
    [ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("GarveRix.__CBrowser\0\0")]
    public partial class CBrowserClass : _CBrowser, CBrowser, __CBrowser_Event
    {
        /// <summary>
        /// Extern InternalCall members have no managed body; the runtime sends each call to the COM
        /// object. The DispIds are not shared across the coclasses: Init is 0x60030003 here but
        /// 0x60030000 in the other two, so don't copy them from one class to another.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In, Out] ref bool EmptyGrid);
        /// <summary>
        /// Because the argument is ref, the component may replace the caller's variable and the new
        /// reference is copied back. Optional with IDispatchConstant gives late-bound callers a
        /// null dispatch reference as the default.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030004)]
        public virtual extern void CheckClassForDead([In, Out, MarshalAs(UnmanagedType.Interface), Optional, IDispatchConstant] ref CodeClass ACodeClass);
        /// <summary>
        /// Takes no arguments and returns nothing, so any cleanup it performs happens entirely
        /// inside the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void Shutdown();
        /// <summary>
        /// Without a MarshalAs, a bool in COM interop is marshaled as VARIANT_BOOL, so the
        /// component's -1 reads as true and 0 as false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        public virtual extern bool IsVisible();
        /// <summary>
        /// The command ID goes in by reference, and any value the component writes to it replaces
        /// the caller's int after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000d)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000e)]
        public virtual extern void RestorePositions();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000f)]
        public virtual extern void ShowResults();
        /// <summary>
        /// The returned interface pointer is wrapped as an EnvDTE Window, so the caller gets the
        /// automation object for this tool window rather than a handle.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Window WindowObject();
        /// <summary>
        /// A caller that omits the trailing arguments sends ASearchedScope -1, AName as an empty
        /// BSTR, AFindID -1 and bUnattended false. Every parameter is ref, so the component's
        /// changes flow back into the variables the caller passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        public virtual extern void BrowseRefs([In, Out, MarshalAs(UnmanagedType.Interface), Optional, IDispatchConstant] ref CodeElement ACodeElement, [In, Out, Optional, DefaultParameterValue((short) (-1))] ref short ASearchedScope, [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string AName, [In, Out, Optional, DefaultParameterValue((int) (-1))] ref int AFindID, [In, Out, Optional, DefaultParameterValue(false)] ref bool bUnattended);
        /// <summary>
        /// The getter and setter share DispId 0x68030002 because they form one COM property
        /// (propget/propput). They must keep the same ID.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CodeElement get_LastCodeElement();
        /// <summary>
        /// The accessors are declared as SpecialName methods rather than as a C# property, so
        /// managed callers call get_LastCodeElement and set_LastCodeElement by name. The setter
        /// takes the element by ref.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)]
        public virtual extern void set_LastCodeElement([In, Out, MarshalAs(UnmanagedType.Interface)] ref CodeElement p0);
        /// <summary>
        /// LastSearchedScope is the property at 0x68030001. Its value has the same short type as
        /// ASearchedScope in BrowseRefs.
        /// </summary>
        [DispId(0x68030001)]
        public virtual extern short LastSearchedScope { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] set; }
        /// <summary>
        /// Has no arguments or result, so whatever history it loads stays inside the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030019)]
        public virtual extern void LoadAllInComboHistory();
        /// <summary>
        /// Unlike BrowseRefs, both strings are In-only and passed by value, so the component's
        /// changes to them never reach the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030020)]
        public virtual extern void BrowseRefsDesigner([In, MarshalAs(UnmanagedType.BStr)] string RootComponent, [In, MarshalAs(UnmanagedType.BStr)] string SelectedControl);
    }

    /// <summary>
    /// Coclass for the comments checker window. Its lifecycle members mirror CBrowserClass but use
    /// their own DispIds starting at 0x60030000.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None), Guid("4F43266B-95BA-416C-AC06-DC18BE819ECE"), ComSourceInterfaces("GarveRix.__CCommentsChecker\0\0")]
    public partial class CCommentsCheckerClass : _CCommentsChecker, CCommentsChecker, __CCommentsChecker_Event
    {
        /// <summary>
        /// The explicit In, Out on each ref argument matches the default for ref, so these
        /// arguments marshal exactly like CBrowserClass.Init. The argument order must stay the
        /// same.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In, Out] ref bool EmptyGrid);
        /// <summary>
        /// Shutdown here is 0x60030001, whereas CBrowserClass uses 0x60030007; each ID must match
        /// this coclass's own type library entry.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern bool IsVisible();
        /// <summary>
        /// The IDs jump from 0x60030002 to 0x60030005. They need not be contiguous, but each one
        /// must equal the ID the component registers for the member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void RestorePositions();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Window WindowObject();
        /// <summary>
        /// Shares ID 0x60030009 with CRevStrClass.BrowseStrings, so a late-bound call by that ID
        /// runs a different operation depending on which object receives it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        public virtual extern void Find();
    }

    /// <summary>
    /// Coclass for the review strings window. Its DispIds match CCommentsCheckerClass one for one,
    /// with only the last member differing.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("GarveRix.__CRevStr\0\0"), Guid("F95B5706-44BF-4642-AB97-F3678F224F62")]
    public partial class CRevStrClass : _CRevStr, CRevStr, __CRevStr_Event
    {
        /// <summary>
        /// As in CBrowserClass.Init, the interface arguments carry no explicit In, Out, which is
        /// still in/out because they are ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In, Out] ref bool EmptyGrid);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern bool IsVisible();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030005)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern void RestorePositions();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Window WindowObject();
        /// <summary>
        /// The only member in which this coclass differs from CCommentsCheckerClass; it takes
        /// nothing and returns nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030009)]
        public virtual extern void BrowseStrings();
    }

    /// <summary>
    /// Grid host shared by the tool windows. Unlike the other coclasses, this one is not marked
    /// FCanCreate in its TypeLibType.
    /// </summary>
    [ComImport]
    [Guid("56347DC1-9EDC-4839-A06F-11C308E7B9C1"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("GarveRix.__DocCrossRefs\0\0")]
    public partial class DocCrossRefsClass : _DocCrossRefs, DocCrossRefs, __DocCrossRefs_Event
    {
        /// <summary>
        /// The grid IDs start at 0x60030019, the same number CBrowserClass uses for
        /// LoadAllInComboHistory. IDs are looked up per object, so the two do not collide.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030019)]
        public virtual extern void ChangeGroupByBoxVisible();
        /// <summary>
        /// The pane kind comes back through the ref string rather than as a return value, so the
        /// caller must pass a variable to receive it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001a)]
        public virtual extern void GetPaneKind([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
        /// <summary>
        /// The flag is passed by ref, so the component may write back a changed state into the
        /// caller's bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001b)]
        public virtual extern void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
        /// <summary>
        /// The column index is a 16-bit short, so only indexes from -32768 to 32767 can be passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001c)]
        public virtual extern void GroupByThisColumn([In, Out] ref short ColIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001d)]
        public virtual extern bool IsGridRecordSelected();
        /// <summary>
        /// If EmptyGrid is omitted it defaults to false; the layout name and the flag are both
        /// copied back after the call.
        /// </summary>
        [DispId(0x6003001e), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In, Out, Optional, DefaultParameterValue(false)] ref bool EmptyGrid);
        /// <summary>
        /// The title and header are both passed as ref BSTRs, so the component may replace either
        /// one.
        /// </summary>
        [DispId(0x6003001f), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030020)]
        public virtual extern void RefetchGridEx();
        [DispId(0x60030021), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RemoveGroup([In, Out] ref short GroupIndex);
        [DispId(0x60030022), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Resize();
        [DispId(0x60030023), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveLayout();
        /// <summary>
        /// The enum is marshaled as its integer value. For example, OutputType.outputReviewStrings
        /// reaches the component as 1, telling it which of the three outputs the searched word
        /// belongs to.
        /// </summary>
        [DispId(0x60030024), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SelectInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SearchedWord, [In, Out] ref OutputType otX);
        [DispId(0x60030025), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Grid_GroupBy();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030026)]
        public virtual extern void Grid_ShowFields();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030027)]
        public virtual extern void Grid_Sort();
        /// <summary>
        /// The IDs jump from 0x60030027 to 0x60030031. The marshaler turns the returned BSTR into a
        /// managed string and frees the native copy.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030031)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns();
    }

    /// <summary>
    /// Dual interface: calls may go through the vtable as well as IDispatch. In a ComImport
    /// interface the declaration order defines the vtable slots, so members must not be reordered,
    /// inserted or removed. Keep the DispIds identical to CBrowserClass.
    /// </summary>
    [ComImport, Guid("D9C3A71B-6D0E-46F7-88F8-A854AD9580C8"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CBrowser
    {
        /// <summary>
        /// This first slot follows the IDispatch methods, because the interface is dual and every
        /// later member's slot is counted from here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030003)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace WorkspaceObject, [In, Out] ref bool EmptyGrid);
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void CheckClassForDead([In, Out, MarshalAs(UnmanagedType.Interface), Optional, IDispatchConstant] ref CodeClass ACodeClass);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        void Shutdown();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsVisible();
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand([In, Out] ref int CommandID);
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall)]
        void RestorePositions();
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall)]
        void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030011)]
        void BrowseRefs([In, Out, MarshalAs(UnmanagedType.Interface), Optional, IDispatchConstant] ref CodeElement ACodeElement, [In, Out, Optional, DefaultParameterValue((short) (-1))] ref short ASearchedScope, [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string AName, [In, Out, Optional, DefaultParameterValue((int) (-1))] ref int AFindID, [In, Out, Optional, DefaultParameterValue(false)] ref bool bUnattended);
        /// <summary>
        /// The getter is declared before the setter, so it occupies the earlier vtable slot;
        /// swapping them would send vtable calls to the wrong accessor.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002), SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement get_LastCodeElement();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030002)]
        void set_LastCodeElement([In, Out, MarshalAs(UnmanagedType.Interface)] ref CodeElement p0);
        /// <summary>
        /// A C# property with both accessors defines two consecutive vtable slots, get then set,
        /// immediately after set_LastCodeElement.
        /// </summary>
        [DispId(0x68030001)]
        short LastSearchedScope { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] set; }
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        void LoadAllInComboHistory();
        /// <summary>
        /// This is the last vtable slot, so any new member would have to go after it and would also
        /// need to exist in the component.
        /// </summary>
        [DispId(0x60030020), MethodImpl(MethodImplOptions.InternalCall)]
        void BrowseRefsDesigner([In, MarshalAs(UnmanagedType.BStr)] string RootComponent, [In, MarshalAs(UnmanagedType.BStr)] string SelectedControl);
    }

    /// <summary>
    /// The values are implicit (0, 1, 2) and are marshaled as integers. Reordering or inserting
    /// members changes what the component receives.
    /// </summary>
    [Guid("5BEE79DF-61B2-4FCC-B7FA-EB459FE63B58")]
    public enum OutputType
    {
        /// <summary>
        /// Sent as 0 when passed to SelectInCode.
        /// </summary>
        outputFindReferences,
        /// <summary>
        /// Sent as 1 when passed to SelectInCode.
        /// </summary>
        outputReviewStrings,
        /// <summary>
        /// Sent as 2 when passed to SelectInCode.
        /// </summary>
        outputCommentsChecker
    }
}
