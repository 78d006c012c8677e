/*
 * Declares a dispatch-only COM interface that carries three requests: a popup menu request with a
 * position and several grid values, an operation request with a numeric command and extra text,
 * and a request to browse to a line and column in a Visual Studio project item. Each member is
 * bound by its dispatch ID rather than by its position. None of the members has a managed body, so
 * the runtime forwards every call through IDispatch.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport binds this declaration to an existing COM interface by the GUID below, so changing
    /// the GUID breaks that binding.
    /// </summary>
    [ComImport()]
    [System.Runtime.InteropServices.GuidAttribute("BFA03FD8-5DB0-4715-BECE-99F097977247")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4240)))]
    public interface __CCodeAnalyzer
    {
        
        /// <summary>
        /// All eight arguments are passed in only, so nothing the receiver changes flows back to
        /// the caller, and HitExtraInfo crosses as a BSTR.
        /// </summary>
        [DispIdAttribute(1)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void MenuPopupAsked([In()] float X, [In()] float Y, [In()] bool Docked, [In()] bool GroupByBoxVisible, [In()] int RowCount, [In()] bool IsRowSelected, [In()] bool CanRefresh, [In()] [MarshalAs(UnmanagedType.BStr)] string HitExtraInfo);
        
        /// <summary>
        /// CommandID is a signed 16-bit value, so command numbers above 32767 cannot be sent
        /// through this member.
        /// </summary>
        [DispIdAttribute(2)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void OperationAsked([In()] short CommandID, [In()] [MarshalAs(UnmanagedType.BStr)] string AdditionalData);
        
        /// <summary>
        /// The project item crosses as an EnvDTE automation interface pointer, together with the
        /// line and column to browse to.
        /// </summary>
        [DispIdAttribute(3)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall, MethodCodeType=System.Runtime.CompilerServices.MethodCodeType.Runtime)]
        [PreserveSig()]
        void BrowseInCodeAsked([In()] [MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In()] int iLine, [In()] int iCol);
    }
}
