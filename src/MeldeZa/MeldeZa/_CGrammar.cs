/*
 * Declares a COM interface through which managed code drives an external grammar object: a
 * language is chosen by name, an EnvDTE code element is parsed, and the parsed result is then read
 * through methods that take integer arguments. No member has a managed body, so each call goes
 * straight to the COM object behind the GUID, which defines the method's effects and the meaning
 * of its return values.
 */
namespace MeldeZa
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;
    
    
    /// <summary>
    /// Because the interface is ComImport, the order of the method declarations is taken as the
    /// order of the COM vtable slots, so inserting, removing or reordering members makes calls land
    /// on the wrong methods.
    /// </summary>
    [TypeLibTypeAttribute(((short)(4304)))]
    [GuidAttribute("764697AD-1CF1-4C03-9936-DFFBD6D2AA8A")]
    [ComImport()]
    public interface _CGrammar
    {
        
        /// <summary>
        /// InternalCall with no managed body means the runtime routes the call to the COM object,
        /// and the DispId is the dispatch identifier used when the method is reached through
        /// IDispatch.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809365)]
        void Init();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809366)]
        void Shutdown();
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809367)]
        int SetGrammar([In()] [MarshalAs(UnmanagedType.BStr)] string sLanguage);
        
        /// <summary>
        /// The CodeElement from the EnvDTE code model is marshaled as a COM interface pointer, and
        /// the returned int is whatever status or node value the implementation produces.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809368)]
        int Parse([In()] [MarshalAs(UnmanagedType.Interface)] CodeElement ceX);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809371)]
        int GetParent([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809372)]
        int GetGrandParent([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809373)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValue([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809374)]
        int GetChild([In()] int iNode, [In()] int iChildIndex);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809375)]
        int GetNumChildren([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809376)]
        int GetSymbolID([In()] [MarshalAs(UnmanagedType.BStr)] string SymbolName);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809377)]
        int GetNodeSymbolID([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809378)]
        int GetNodeIndex([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809379)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSymbolName([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809380)]
        int GetLine([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809381)]
        int GetCol([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809382)]
        int GetEndLine([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809383)]
        int GetPrevSibling([In()] int iNode);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809384)]
        int GetNextSibling([In()] int iNode);
        
        /// <summary>
        /// Strings cross the boundary as BSTR, and FindNext takes an int argument, so how a search
        /// begun by StartSearch continues is determined by the COM implementation.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809385)]
        int StartSearch([In()] [MarshalAs(UnmanagedType.BStr)] string ClauseName);
        
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610809386)]
        int FindNext([In()] int iNode);
    }
}
