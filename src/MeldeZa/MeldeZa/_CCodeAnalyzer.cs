/*
 * Declares the COM interface _CCodeAnalyzer so managed code can call an analyzer object through
 * it. Init receives EnvDTE DTE and AddIn objects, two SolvaRen.CAppSettings objects, a DAO
 * Workspace and Database, and a bool. Other members take 16-bit command IDs or report a found item
 * with its line and column. The interface holds no state, so every call goes directly to the COM
 * object.
 */
namespace MeldeZa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// TypeLibType 4304 is FHidden, FDual, FNonExtensible and FDispatchable combined. With no
    /// InterfaceType attribute, a ComImport interface defaults to dual, so declaration order fixes
    /// the vtable slots after IDispatch's. Reordering, inserting or removing members makes calls
    /// land on the wrong server method.
    /// </summary>
    [TypeLibType(((short)(4304)))]
    [Guid("37795404-58A0-49A6-AC85-E1FB300EB2BA")]
    [ComImport()]
    public interface _CCodeAnalyzer
    {
        
        /// <summary>
        /// Every environment object is passed as an interface pointer, so the server gets the
        /// caller's live objects. EmptyGrid carries no MarshalAs and so goes as a VARIANT_BOOL.
        /// </summary>
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Init([In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] EnvDTE.DTE DTEObject, [In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] EnvDTE.AddIn AddInObject, [In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] SolvaRen.CAppSettings AppSettingsObject_HKCU, [In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] SolvaRen.CAppSettings AppSettingsObject_HKLM, [In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] DAO.Workspace WorkspaceObject, [In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] DAO.Database dbTeam, [In()] bool EmptyGrid);
        
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Shutdown();
        
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MarkAllInActiveTextDocument();
        
        /// <summary>
        /// tdX is an In and Out interface reference, so the server can replace the TextDocument
        /// that the caller's variable points to.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MarkAllInTextDocument([In(), Out()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] ref EnvDTE.TextDocument tdX);
        
        /// <summary>
        /// The three ints go as I4 and the two strings as BSTR copies. iLine and iCol are passed as
        /// given, with no range check here.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ProblemFound([In()] [MarshalAs(UnmanagedType.I4, SafeArraySubType=VarEnum.VT_EMPTY)] int CategoryKind, [In()] [MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)] EnvDTE.CodeElement oCodeElement, [In()] [MarshalAs(UnmanagedType.I4, SafeArraySubType=VarEnum.VT_EMPTY)] int Kind, [In()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] string sName, [In()] [MarshalAs(UnmanagedType.I4, SafeArraySubType=VarEnum.VT_EMPTY)] int iLine, [In()] [MarshalAs(UnmanagedType.I4, SafeArraySubType=VarEnum.VT_EMPTY)] int iCol, [In()] [MarshalAs(UnmanagedType.BStr, SafeArraySubType=VarEnum.VT_EMPTY)] string sAdditionalInfo);
        
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsVisible();
        
        /// <summary>
        /// The returned EnvDTE.Window pointer reaches managed code wrapped in a runtime callable
        /// wrapper.
        /// </summary>
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface, SafeArraySubType=VarEnum.VT_EMPTY)]
        EnvDTE.Window WindowObject();
        
        /// <summary>
        /// CommandID is a 16-bit short, so only values from -32768 to 32767 can be passed. The same
        /// type is used by PrepareOperation and FinishOperation.
        /// </summary>
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ExecuteCommand([In()] [MarshalAs(UnmanagedType.I2, SafeArraySubType=VarEnum.VT_EMPTY)] short CommandID);
        
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetOption();
        
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowResults();
        
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PrepareOperation([In()] [MarshalAs(UnmanagedType.I2, SafeArraySubType=VarEnum.VT_EMPTY)] short CommandID);
        
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FinishOperation([In()] [MarshalAs(UnmanagedType.I2, SafeArraySubType=VarEnum.VT_EMPTY)] short CommandID);
        
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowOptionsDialog();
    }
}
