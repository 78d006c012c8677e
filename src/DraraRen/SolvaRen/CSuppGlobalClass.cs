/*
 * Declares a managed wrapper for a COM class whose class ID is given by the Guid. Each extern
 * virtual member has no managed body, so a call goes through the _CSuppGlobal and CSuppGlobal
 * interfaces to the COM object and is dispatched by the member's DispId. Strings cross as BSTRs
 * and EnvDTE objects cross as COM interface pointers. A ref parameter marked In and Out may be
 * changed by the callee, and that change is copied back into the caller's variable. Optional
 * parameters carry declared defaults so callers may leave them out, and several values are exposed
 * as get_/set_ pairs that share one DispId.
 */
namespace SolvaRen
{
  using System;
  using System.Runtime.InteropServices;
  using System.Runtime.InteropServices.CustomMarshalers;
  using System.Runtime.CompilerServices;

  [ComImport, Guid("372842B7-9AD7-4923-8A55-3E1825426EF8"), TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId), ClassInterface(ClassInterfaceType.None)]
  public partial class CSuppGlobalClass : _CSuppGlobal, CSuppGlobal
  {
    /// <summary>
    /// The directory string is marked In only, so anything the callee does to it is not copied
    /// back. The result is a 16-bit short, not a bool.
    /// </summary>
    [DispId(0x60030059)]
    public extern virtual short CreatePath([In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);
    [DispId(0x6003005a)]
    public extern virtual bool AreGraphicsVisible();
    /// <summary>
    /// When DisplayMessage is omitted, true is passed.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0x6003005b)]
    public extern virtual bool CanModifySingleDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, DefaultParameterValue(true)] ref bool DisplayMessage);
    /// <summary>
    /// Returns an EnvDTE.CodeElement interface. Because of IDispatchConstant, an omitted tpX is
    /// passed as a null dispatch wrapper. An omitted MaxDepth is passed as
    /// CEFP_MaxDepth.depthFields.
    /// </summary>
    [return: MarshalAs(UnmanagedType.Interface)]
    [DispId(0x6003005c), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual EnvDTE.CodeElement CEFP([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.TextPoint tpX, [Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);
    [DispId(0x6003005d)]
    public extern virtual void DebugLog([In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventDescription);
    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(0x6003005e)]
    public extern virtual string DoHL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);
    /// <summary>
    /// Both handles travel as 32-bit int values by reference, so the callee can overwrite the
    /// caller's variables.
    /// </summary>
    [DispId(0x6003005f)]
    public extern virtual void DrawGrip([In, Out] ref int ClientHwnd, [In, Out] ref int ClientHDC);
    [DispId(0x60030060)]
    public extern virtual int EstimateProjectItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItems piXs);
    [DispId(0x60030061)]
    public extern virtual int EstimateSolutionItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);
    /// <summary>
    /// The combo box is marshaled as IDispatch, so any automation object can be passed. If all four
    /// flags are omitted, AllOpenDocuments, FilterByActiveProjectLang and CurrentMember are sent as
    /// true and CurrentClass as false.
    /// </summary>
    [DispId(0x60030062)]
    public extern virtual void FillScopeCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In, Out, Optional, DefaultParameterValue(true)] ref bool AllOpenDocuments, [In, Out, Optional, DefaultParameterValue(true)] ref bool FilterByActiveProjectLang, [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentMember, [In, Out, Optional, DefaultParameterValue(false)] ref bool CurrentClass);
    [DispId(0x60030063)]
    public extern virtual ScopeCombo GetScopeFromCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);
    /// <summary>
    /// get_hMainWnd and set_hMainWnd share DispId 0x68030056, so COM treats them as the get and put
    /// accessors of one property. SpecialName marks them as accessor methods.
    /// </summary>
    [SpecialName]
    [DispId(0x68030056)]
    public extern virtual int get_hMainWnd();
    [SpecialName]
    [DispId(0x68030056)]
    public extern virtual void set_hMainWnd([In, Out] ref int p0);
    /// <summary>
    /// Pairs with get_FileVersion further down through the shared DispId 0x68030055; where each
    /// accessor is declared does not matter.
    /// </summary>
    [SpecialName]
    [DispId(0x68030055)]
    public extern virtual void set_FileVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0x60030064)]
    public extern virtual void InitHtmlHelp();
    /// <summary>
    /// The settings object is passed In and Out by reference, so the callee can put a different
    /// CAppSettings object into the caller's variable.
    /// </summary>
    [DispId(0x60030065)]
    public extern virtual void InitSuppLibrary([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings_HKCU);
    /// <summary>
    /// Both arguments here are In only and passed by value, unlike InsureFileIsModifiable below, so
    /// the caller's variables cannot be replaced.
    /// </summary>
    [DispId(0x60030066), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual bool InsureDocumentIsModifiable([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX);
    [DispId(0x60030067)]
    public extern virtual bool InsureFileIsModifiable([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
    [DispId(0x60030068)]
    public extern virtual bool IsGrayColor();
    /// <summary>
    /// IsInClass, IsInInterface, IsInMethod, IsInNamespace and IsInType all share this shape. If
    /// vpX is omitted, IDispatchConstant makes it a null dispatch wrapper.
    /// </summary>
    [DispId(0x60030069)]
    public extern virtual bool IsInClass([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);
    [DispId(0x6003006a)]
    public extern virtual bool IsInInterface([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);
    [DispId(0x6003006b)]
    public extern virtual bool IsInMethod([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);
    [DispId(0x6003006c)]
    public extern virtual bool IsInNamespace([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);
    [DispId(0x6003006d)]
    public extern virtual bool IsInType([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);
    /// <summary>
    /// Only sErrDesc is required. A one-argument call passes the declared defaults for the other
    /// three parameters, such as iLine 0 and bNoMsgBox false.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0x6003006e)]
    public extern virtual void ProcessError([MarshalAs(UnmanagedType.BStr)] ref string sErrDesc, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sLocation, [Optional, DefaultParameterValue(0)] ref int iLine, [Optional, DefaultParameterValue(false)] ref bool bNoMsgBox);
    [DispId(0x6003006f)]
    public extern virtual void SetWindowOntop([In, Out] ref int hWindow);
    [DispId(0x60030070)]
    public extern virtual void ShutdownHtmlHelp();
    /// <summary>
    /// Takes the same inputs as CEFP plus IsEnclosing_Out, a required bool that the callee writes
    /// back. It sits before tpX and MaxDepth because C# requires optional parameters to come after
    /// required ones.
    /// </summary>
    [return: MarshalAs(UnmanagedType.Interface)]
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(0x60030076)]
    public extern virtual EnvDTE.CodeElement CEFP_FirstBelow([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out] ref bool IsEnclosing_Out, [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.TextPoint tpX, [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);
    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(0x60030077)]
    public extern virtual string GetStatusName([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);
    [return: MarshalAs(UnmanagedType.BStr)]
    [DispId(0x60030078)]
    public extern virtual string GetGridVisibleColumns([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);
    [DispId(0x60030079)]
    public extern virtual short GetStdAsciiCode([In, Out] ref short HookedKeyCode);
    /// <summary>
    /// Takes the same DetailText as ShowWarning plus a 16-bit short passed by reference.
    /// </summary>
    [DispId(0x6003007a)]
    public extern virtual void ShowWarningT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText, [In, Out] ref short T);
    [DispId(0x6003007b), MethodImpl(MethodImplOptions.InternalCall)]
    public extern virtual void ShowWarning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText);
    [return: MarshalAs(UnmanagedType.BStr)]
    [SpecialName]
    [DispId(0x68030055)]
    public extern virtual string get_FileVersion();
    /// <summary>
    /// VSVersion uses DispId 0x6803007d for both get and set, and VSEdition uses 0x6803007c. Each
    /// property's setter takes its new value by reference in p0.
    /// </summary>
    [return: MarshalAs(UnmanagedType.BStr)]
    [SpecialName]
    [DispId(0x6803007d)]
    public extern virtual string get_VSVersion();
    [SpecialName]
    [DispId(0x6803007d)]
    public extern virtual void set_VSVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
    [return: MarshalAs(UnmanagedType.BStr)]
    [SpecialName]
    [DispId(0x6803007c)]
    public extern virtual string get_VSEdition();
    [SpecialName]
    [DispId(0x6803007c)]
    public extern virtual void set_VSEdition([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
  }
}
