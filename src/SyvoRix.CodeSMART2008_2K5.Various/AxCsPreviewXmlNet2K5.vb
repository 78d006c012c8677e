Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CPreviewXML class of the product's COM library AxCsPreviewXmlNet2K5 (the XML comments preview tool window), which is not in the
' repository: only the members that SubsystemPreviewXML calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsPreviewXmlNet2K5

    ''' <summary>
    ''' Members map to vtable slots in the order declared here, so that order has to stay as it is.
    ''' </summary>
    <ComImport(), Guid("CBC58CBC-1CF2-429F-8E8F-F61E550B835E"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CPreviewXML
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal CodeEngineObject As CyvaTor.CCodeEngine)
        ''' <summary>
        ''' Declared as a function rather than a property, so it takes an ordinary method slot in
        ''' the order above.
        ''' </summary>
        Function WindowObject() As EnvDTE.Window
        ReadOnly Property Visible() As Boolean
        Sub Show()
        ''' <summary>
        ''' The Object parameter is marshalled as a VARIANT, so any object can be passed without a
        ''' more specific interop type.
        ''' </summary>
        Sub Update(ByVal CodeElementObject As Object)
        Sub Clear()
        ''' <summary>
        ''' All four arguments, lplRetVal included, are passed ByVal as 32-bit integers, so nothing
        ''' the COM side writes to them comes back to the caller.
        ''' </summary>
        Sub CodeWindowMessage(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByVal lplRetVal As Integer)
        Sub Shutdown()
    End Interface

    ''' <summary>
    ''' Shares its GUID with _CPreviewXML, so both names refer to one COM interface; the CoClass
    ''' attribute makes New CPreviewXML create CPreviewXMLClass.
    ''' </summary>
    <ComImport(), Guid("CBC58CBC-1CF2-429F-8E8F-F61E550B835E"), CoClass(GetType(CPreviewXMLClass))> _
    Public Interface CPreviewXML
        Inherits _CPreviewXML
    End Interface

    ''' <summary>
    ''' The runtime creates the COM object from this class's GUID and, with ClassInterfaceType.None,
    ''' exposes it only through the interfaces listed.
    ''' </summary>
    <ComImport(), Guid("8928AF9F-3B5C-493D-8077-344619BF8A14"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CPreviewXMLClass
        Implements _CPreviewXML, CPreviewXML

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal CodeEngineObject As CyvaTor.CCodeEngine) Implements _CPreviewXML.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function WindowObject() As EnvDTE.Window Implements _CPreviewXML.WindowObject
        End Function

        ''' <summary>
        ''' The MethodImpl attribute sits on the Get accessor, since that accessor is the method the
        ''' runtime forwards to the COM property getter.
        ''' </summary>
        Public Overridable ReadOnly Property Visible() As Boolean Implements _CPreviewXML.Visible
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Get
            End Get
        End Property

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Show() Implements _CPreviewXML.Show
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Update(ByVal CodeElementObject As Object) Implements _CPreviewXML.Update
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Clear() Implements _CPreviewXML.Clear
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CodeWindowMessage(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByVal lplRetVal As Integer) Implements _CPreviewXML.CodeWindowMessage
        End Sub

        ''' <summary>
        ''' Like every member here, the empty body is only a placeholder; the runtime replaces it
        ''' with a call into the COM object.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CPreviewXML.Shutdown
        End Sub
    End Class

End Namespace
