Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsOutliningNet2K5 (code outlining), which is not in the repository: only the
' members that the connector calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsOutliningNet2K5

    ''' <summary>
    ''' A dual, dispatchable COM interface. Its members map to COM slots by declaration order, so
    ''' reordering these Subs would send calls to the wrong COM method.
    ''' </summary>
    <ComImport(), Guid("2009E5F5-8368-4036-8D0C-9638B5AC68F5"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COutlining
        ''' <summary>
        ''' Takes the IDE and add-in objects, two settings objects, two DAO databases and a DAO
        ''' workspace. The argument order and types must match the COM signature exactly.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CollapseDefinitions()
        Sub CollapseAllRegions()
        Sub CollapseAllXRegions()
        Sub CreateRegionFromSelection()
        Sub CreateXRegionFromSelection()
    End Interface

    ''' <summary>
    ''' Shares its GUID with _COutlining. The CoClass attribute makes New COutlining create a
    ''' COutliningClass instance.
    ''' </summary>
    <ComImport(), Guid("2009E5F5-8368-4036-8D0C-9638B5AC68F5"), CoClass(GetType(COutliningClass))> _
    Public Interface COutlining
        Inherits _COutlining
    End Interface

    ''' <summary>
    ''' A creatable COM class. ClassInterface None means no class interface is generated, so its COM
    ''' surface is the _COutlining interface it implements.
    ''' </summary>
    <ComImport(), Guid("D3675E7A-7E05-4C6B-9162-9F53D3726688"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COutliningClass
        Implements _COutlining, COutlining

        ''' <summary>
        ''' These empty bodies never run. With InternalCall and the Runtime code type, the runtime
        ''' forwards each call to the underlying COM object.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _COutlining.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CollapseDefinitions() Implements _COutlining.CollapseDefinitions
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CollapseAllRegions() Implements _COutlining.CollapseAllRegions
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CollapseAllXRegions() Implements _COutlining.CollapseAllXRegions
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CreateRegionFromSelection() Implements _COutlining.CreateRegionFromSelection
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CreateXRegionFromSelection() Implements _COutlining.CreateXRegionFromSelection
        End Sub

    End Class

End Namespace
