Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CTextSuggest class of the product's COM library AxCsTextSuggestNet2K5 (the text suggestion manager), which is not in the
' repository: only the members that SubsystemTextSuggest calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsTextSuggestNet2K5

    ''' <summary>
    ''' The members below fill this dual interface's vtable in declaration order, so they must keep
    ''' that order.
    ''' </summary>
    <ComImport(), Guid("5EC34D8F-9797-46BF-B4A9-22B471C103B7"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CTextSuggest
        ''' <summary>
        ''' DAO objects are COM types, so the database is passed to the COM side as an interface
        ''' pointer.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal PersDBObject As DAO.Database)
        Sub ShowManager()
        ''' <summary>
        ''' Read-only, so the .NET side can only query it; its getter is the member the runtime
        ''' calls.
        ''' </summary>
        ReadOnly Property EnableSettingChanged() As Boolean
    End Interface

    ''' <summary>
    ''' Has the same GUID as _CTextSuggest and names CTextSuggestClass as its coclass, so New
    ''' CTextSuggest creates that class.
    ''' </summary>
    <ComImport(), Guid("5EC34D8F-9797-46BF-B4A9-22B471C103B7"), CoClass(GetType(CTextSuggestClass))> _
    Public Interface CTextSuggest
        Inherits _CTextSuggest
    End Interface

    ''' <summary>
    ''' The runtime creates the COM object from this GUID; the InternalCall members below have empty
    ''' bodies that it forwards to that object.
    ''' </summary>
    <ComImport(), Guid("B8FC648B-ADCE-43C6-8D7C-BA9B2B84BCEA"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CTextSuggestClass
        Implements _CTextSuggest, CTextSuggest

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal PersDBObject As DAO.Database) Implements _CTextSuggest.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowManager() Implements _CTextSuggest.ShowManager
        End Sub

        Public Overridable ReadOnly Property EnableSettingChanged() As Boolean Implements _CTextSuggest.EnableSettingChanged
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Get
            End Get
        End Property
    End Class

End Namespace
