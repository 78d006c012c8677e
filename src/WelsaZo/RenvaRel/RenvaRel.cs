/*
 * Declares managed views of COM types and holds no logic, since every call is carried out by the
 * COM object behind the interface. _CTabOrderDesigner is the interface that managed code calls,
 * while __CHotKeySupp and __CTabOrderDesigner describe events that the COM side raises. Each
 * delegate mirrors one event method, so a handler can be attached for that event.
 */
namespace RenvaRel
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport with a Guid means the runtime expects no managed implementation; a COM object is
    /// cast to this interface and the Guid is used to query for it. With no InterfaceType
    /// attribute, the ComImport default of a dual interface applies.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4304)))]
    [System.Runtime.InteropServices.GuidAttribute("6BAA8F5B-BA54-4D0E-83C5-820A9A34E3DB")]
    [System.Runtime.InteropServices.ComImport()]
    public interface _CTabOrderDesigner
    {
        /// <summary>
        /// Every parameter is ref, so the callee may write any of them back and callers must pass
        /// assignable variables. Strings cross as BSTRs, and the parameter order must match the COM
        /// definition exactly.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60020000)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void AddItemToList(ref bool TabStop, ref bool NoTabIndex, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        ref string Name, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        ref string SignificantProperty, ref short Index, ref int Left, ref int Top);
        
        /// <summary>
        /// The DispIds of this interface count up by one per member and must keep matching the COM
        /// definition, or late-bound calls reach the wrong method.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60020001)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void FinishedAdding();
        
        /// <summary>
        /// As with AddItemToList, all four parameters are ref, so their values can change on
        /// return.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60020002)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void GetNewOrder(ref short Position, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        ref string ControlName, ref short Index, ref bool TabStop);
        
        /// <summary>
        /// Without PreserveSig, a failing HRESULT is thrown as an exception and the returned bool
        /// is the COM return value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60020003)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool GetOption();
        
        /// <summary>
        /// The two objects are passed as COM interface pointers; DTE is the Visual Studio
        /// automation root object.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60020004)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        ref EnvDTE.DTE oDTE, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        ref string DesignerName);
        
        /// <summary>
        /// The count comes back as a 16-bit short, which matches the short Index and Position
        /// parameters elsewhere.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(0x60020005)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        short ListCount();
        
        [System.Runtime.InteropServices.DispIdAttribute(0x60020006)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Shutdown();
    }

    /// <summary>
    /// Interface __CHotKeySupp
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("D1893996-8940-4F30-91A8-94A825778019")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ComImport()]
    public interface __CHotKeySupp
    {
        
        /// <summary>
        /// PreserveSig means no HRESULT translation happens on this event method.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        void ChangeCaption();
    }
    
    /// <summary>
    /// ComVisible(false) keeps the delegate out of any exported type library; its empty signature
    /// matches ChangeCaption.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CHotKeySupp_ChangeCaptionEventHandler();
    
    /// <summary>
    /// Interface __CTabOrderDesigner
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("F888FB08-D255-4308-97C1-A64BF25CF0E6")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.ComImport()]
    public interface __CTabOrderDesigner
    {
        
        /// <summary>
        /// In and Out on a ref BSTR mean the string is copied to the handler and any reassignment
        /// is copied back to the raiser.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        void SelectControl([System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.OutAttribute()]
        [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        ref string Name);
        
        /// <summary>
        /// Both flags are copied back after the handler returns, so a handler can change what the
        /// raiser sees.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        void ReloadControls([System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.OutAttribute()]
        ref bool OnlyWithTabStop, [System.Runtime.InteropServices.InAttribute(), System.Runtime.InteropServices.OutAttribute()]
        ref bool ShowLabels);
        
        /// <summary>
        /// Like the other event methods here, ApplyOrder takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        void ApplyOrder();
    }
    
    /// <summary>
    /// The delegate matches ApplyOrder on __CTabOrderDesigner.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CTabOrderDesigner_ApplyOrderEventHandler();
    
    /// <summary>
    /// The In and Out markings repeat those on ReloadControls, so changes to both flags flow back
    /// to the raiser.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CTabOrderDesigner_ReloadControlsEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out()]
    ref bool OnlyWithTabStop, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out()]
    ref bool ShowLabels);
    
    /// <summary>
    /// The BSTR marshaling repeats SelectControl, so the string the handler receives and returns
    /// crosses as a BSTR.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CTabOrderDesigner_SelectControlEventHandler([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
    ref string Name);
}
