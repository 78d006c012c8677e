/*
 * Declares managed bindings for two COM classes and their interfaces, so .NET code can create and
 * call them without a hand-written wrapper. None of the extern methods has a body. The runtime
 * routes each call to the COM object through the interface that owns the same DispId, so each
 * class mirrors its dual interface member for member. The dual interfaces _CExtFind and
 * _DocExtFind are bound through the vtable as well as through IDispatch, so their member order is
 * part of the binary contract. The dispatch-only __CExtFind interface and the matching delegate
 * describe the one event the find object raises back to managed listeners.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RenviMex
{ 
  
  
  // CoClass: CExtFindClass
  [ComSourceInterfaces("RenviMex.__CExtFind\0\0")]
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("964DC2BB-A29A-43BD-B4C4-0ED2CBB3942D")]
  [ComImport]
  public partial class CExtFindClass : _CExtFind, CExtFind, __CExtFind_Event
  {

    /// <summary>
    /// Members of a ComImport class have no managed body. InternalCall with MethodCodeType.Runtime
    /// makes the runtime forward each call to the COM object, and each DispId must equal the one on
    /// the same member of _CExtFind. Both arguments are passed by reference, so the COM side may
    /// change CommandID or PaneNo and the caller sees the new values.
    /// </summary>
    [DispId(1610809353)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void ExecuteCommand(ref int CommandID, ref short PaneNo);
    /// <summary>
    /// All five object arguments are marshalled as COM interface pointers rather than as variants.
    /// EmptyGrid is passed by reference as a COM boolean, so the callee can write back to it.
    /// Because every parameter is ref, C# callers of this COM method may pass plain values, and the
    /// compiler supplies temporaries.
    /// </summary>
    [DispId(1610809354)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, ref bool EmptyGrid);
    /// <summary>
    /// Optional with DefaultParameterValue lets a caller leave out PaneNo, in which case 0 is sent.
    /// In and Out make the value travel both ways.
    /// </summary>
    [DispId(1610809355)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void ColorResultPaneIsChanged([Optional, DefaultParameterValue((short)0), In, Out] ref short PaneNo);
    [DispId(1610809356)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void RestorePositions();
    /// <summary>
    /// SearchLocally and ShowFindDialog both send -1 when PaneNo is omitted, whereas
    /// ColorResultPaneIsChanged sends 0. These defaults are repeated on _CExtFind and must stay in
    /// step with it.
    /// </summary>
    [DispId(1610809357)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void SearchLocally([Optional, DefaultParameterValue((short)-1), In, Out] ref short PaneNo);
    [DispId(1610809358)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void ShowFindDialog([Optional, DefaultParameterValue((short)-1), In, Out] ref short PaneNo);
    [DispId(1610809359)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void Shutdown();
    [DispId(1610809360)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void ShowResults(ref short WhichOne);
    /// <summary>
    /// The returned pointer is marshalled as a COM interface and surfaces as an EnvDTE.Window
    /// wrapper. PaneNo is passed by reference, as in the other pane methods.
    /// </summary>
    [DispId(1610809361)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern  EnvDTE.Window WindowObject(ref short PaneNo);
    /// <summary>
    /// The COM boolean result is converted to a managed bool. WhichOne is passed by reference, as
    /// in ShowResults.
    /// </summary>
    [DispId(1610809362)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  bool IsVisible(ref short WhichOne);
  }

  /// <summary>
  /// DocExtFindClass follows the same pattern as CExtFindClass but lists __DocExtFind as its event
  /// source and carries no TypeLibType flags. ClassInterfaceType.None means no class interface is
  /// generated, so calls travel only through the interfaces the class implements. The
  /// ComSourceInterfaces string is a null-separated list ended by a double null.
  /// </summary>
  [ComSourceInterfaces("RenviMex.__DocExtFind\0\0")]
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("FCDA1241-2392-4619-857E-EC1D8BCDD257")]
  [ComImport]
  public class DocExtFindClass : _DocExtFind, DocExtFind, __DocExtFind_Event
  {

    /// <summary>
    /// Each DispId on this class must match the same member on _DocExtFind, because the runtime
    /// binds the extern call through that interface.
    /// </summary>
    [DispId(1610809386)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void ChangeGroupByBoxVisible();
    [DispId(1610809387)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void GroupByThisColumn(ref short ColIndex);
    [DispId(1610809388)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  bool IsGridRecordSelected();
    /// <summary>
    /// LayoutName is a BSTR passed by reference, so any replacement string the COM side writes is
    /// copied back into the caller's variable. EmptyGrid sends false when omitted.
    /// </summary>
    [DispId(1610809389)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void LoadLayout([MarshalAs(UnmanagedType.BStr), In, Out] ref string LayoutName, [Optional, DefaultParameterValue(false), In, Out] ref bool EmptyGrid);
    /// <summary>
    /// Both strings travel as in/out BSTRs in the same way as LayoutName.
    /// </summary>
    [DispId(1610809390)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void PrintPreview([MarshalAs(UnmanagedType.BStr), In, Out] ref string Title, [MarshalAs(UnmanagedType.BStr), In, Out] ref string Header);
    [DispId(1610809391)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void RefetchGridEx();
    [DispId(1610809392)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void RemoveGroup(ref short GroupIndex);
    [DispId(1610809393)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void Resize();
    [DispId(1610809394)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void SaveLayout();
    /// <summary>
    /// SearchedWord is an in/out BSTR. iUseWildCards is a 16-bit integer rather than a bool, so
    /// callers pass a short flag by reference.
    /// </summary>
    [DispId(1610809395)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void SelectInCode([MarshalAs(UnmanagedType.BStr), In, Out] ref string SearchedWord, ref short iUseWildCards);
    /// <summary>
    /// Unlike GetPaneNo, Grid_GroupBy gives PaneNo no default, so the argument must always be
    /// supplied.
    /// </summary>
    [DispId(1610809396)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void Grid_GroupBy([In, Out] ref short PaneNo);
    [DispId(1610809397)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void Grid_ShowFields();
    [DispId(1610809398)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void Grid_Sort();
    /// <summary>
    /// The BSTR result is converted to a managed string by the marshaller.
    /// </summary>
    [DispId(1610809409)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern  string GetGridVisibleColumns();
    /// <summary>
    /// When PaneNo is left out, 1 is sent. The method returns nothing, so any value the COM side
    /// writes comes back only through this in/out argument.
    /// </summary>
    [DispId(1610809410)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void GetPaneNo([Optional, DefaultParameterValue((short)1), In, Out] ref short PaneNo);
    /// <summary>
    /// ExpandedState is marshalled as a COM boolean by reference, so the callee may change it.
    /// </summary>
    [DispId(1610809411)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void GridSetGroupExpandedState(ref bool ExpandedState);
    [DispId(1610809415)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void ResizeGridOnRefresh();
    [DispId(1610809418)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void OpenAll();
    [DispId(1610809436)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    public virtual extern  void FocusOnEditBox();
  }

  /// <summary>
  /// Member order in this dual interface fixes each method's vtable slot. Reordering, inserting or
  /// removing a member breaks early-bound calls even when every DispId stays right. The order
  /// matches CExtFindClass.
  /// </summary>
  [Guid("E6ABCC9E-6144-47A2-A158-424EBD88CBA6")]
  [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _CExtFind
  {
    /// <summary>
    /// Late-bound IDispatch callers use these DispIds, so each must equal the value on the same
    /// member of CExtFindClass.
    /// </summary>
    [DispId(1610809353)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void ExecuteCommand(ref int CommandID, ref short PaneNo);
    [DispId(1610809354)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, ref bool EmptyGrid);
    [DispId(1610809355)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void ColorResultPaneIsChanged([Optional, DefaultParameterValue((short)0), In, Out] ref short PaneNo);
    [DispId(1610809356)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void RestorePositions();
    /// <summary>
    /// The same -1 default as on CExtFindClass applies here. COM callers see this interface's
    /// value, so the two must agree.
    /// </summary>
    [DispId(1610809357)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void SearchLocally([Optional, DefaultParameterValue((short)-1), In, Out] ref short PaneNo);
    [DispId(1610809358)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void ShowFindDialog([Optional, DefaultParameterValue((short)-1), In, Out] ref short PaneNo);
    [DispId(1610809359)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void Shutdown();
    [DispId(1610809360)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void ShowResults(ref short WhichOne);
    [DispId(1610809361)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.Interface)]
    EnvDTE.Window WindowObject(ref short PaneNo);
    [DispId(1610809362)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    bool IsVisible(ref short WhichOne);
  }

  /// <summary>
  /// The same vtable-order rule as for _CExtFind applies. The DispIds are not contiguous:
  /// 1610809398 is followed by 1610809409, and 1610809418 by 1610809436. They cannot be derived
  /// from position, so each must be kept exactly as written.
  /// </summary>
  [Guid("80194A09-57A5-43C0-8C47-7AC75B81B81E")]
  [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [ComImport]
  public interface _DocExtFind
  {
    /// <summary>
    /// Attribute order on a member has no effect. This combined form binds the same way as the
    /// separate attributes used elsewhere.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610809386)]
    void ChangeGroupByBoxVisible();
    [DispId(1610809387)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void GroupByThisColumn(ref short ColIndex);
    [DispId(1610809388)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    bool IsGridRecordSelected();
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610809389)]
    void LoadLayout([MarshalAs(UnmanagedType.BStr), In, Out] ref string LayoutName, [Optional, DefaultParameterValue(false), In, Out] ref bool EmptyGrid);
    [DispId(1610809390)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void PrintPreview([MarshalAs(UnmanagedType.BStr), In, Out] ref string Title, [MarshalAs(UnmanagedType.BStr), In, Out] ref string Header);
    [DispId(1610809391)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void RefetchGridEx();
    [DispId(1610809392)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void RemoveGroup(ref short GroupIndex);
    [DispId(1610809393)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void Resize();
    [DispId(1610809394)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void SaveLayout();
    [DispId(1610809395)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void SelectInCode([MarshalAs(UnmanagedType.BStr), In, Out] ref string SearchedWord, ref short iUseWildCards);
    [DispId(1610809396)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void Grid_GroupBy([In, Out] ref short PaneNo);
    [DispId(1610809397)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void Grid_ShowFields();
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610809398)]
    void Grid_Sort();
    [DispId(1610809409)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    [return: MarshalAs(UnmanagedType.BStr)]
    string GetGridVisibleColumns();
    /// <summary>
    /// Default 1 for PaneNo, as on DocExtFindClass.
    /// </summary>
    [DispId(1610809410)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void GetPaneNo([Optional, DefaultParameterValue((short)1), In, Out] ref short PaneNo);
    [DispId(1610809411)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void GridSetGroupExpandedState(ref bool ExpandedState);
    [DispId(1610809415)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void ResizeGridOnRefresh();
    [DispId(1610809418)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void OpenAll();
    [DispId(1610809436)]
    [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
    void FocusOnEditBox();
  }

  /// <summary>
  /// InterfaceIsIDispatch makes this a pure dispatch interface. The COM object raises events by
  /// calling Invoke with a DispId, so only DispIds and parameter types bind, not member order.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
  [Guid("05F18F5B-A43F-4DEA-9ADD-1BBB96ADF79A")]
  [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  [ComImport]
  public interface __CExtFind
  {
    /// <summary>
    /// Every argument is in/out, so a handler may change any of them. Examples are RowCount,
    /// IsRowSelected or HitExtraInfo, and the COM side then reads the changed values back once the
    /// call returns. The BSTR argument is marshalled to and from a managed string around the
    /// handler call.
    /// </summary>
    [DispId(1)]
    [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
    void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref short ActivePane, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [MarshalAs(UnmanagedType.BStr), In, Out] ref string HitExtraInfo);
  }

  /// <summary>
  /// ComVisible(false) keeps the delegate out of what COM sees. Its parameter list repeats
  /// FindMenuPopupAsked argument for argument. A handler built from it therefore receives the same
  /// eight ref arguments and can write back to each, so the two signatures must change together.
  /// </summary>
  [ComVisible(false)]
  public delegate void __CExtFind_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref short ActivePane, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [MarshalAs(UnmanagedType.BStr), In, Out] ref string HitExtraInfo);

}
