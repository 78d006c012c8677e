Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsOutliningNet2K3 (code outlining), which is not in the repository: only the
' members that the connector (016) calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsOutliningNet2K3

    ''' <summary>
    ''' Dual, dispatchable COM interface. Under ComImport the runtime maps each member to a vtable
    ''' slot in declaration order, so members here must not be reordered, inserted or removed.
    ''' </summary>
    <ComImport(), Guid("DC859BDE-C910-4F7D-A100-4E295DBEE155"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COutlining
        ''' <summary>
        ''' Init takes the IDE object, the add-in, the HKCU and HKLM settings objects, two DAO
        ''' databases and a workspace. Each is handed to the COM object as a reference.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CollapseDefinitions()
        Sub CollapseAllRegions()
        Sub CollapseAllXRegions()
        Sub CreateRegionFromSelection()
        Sub CreateXRegionFromSelection()
    End Interface

    ''' <summary>
    ''' This interface shares the GUID of _COutlining. The CoClass attribute lets VB code write New
    ''' COutlining(), which creates a COutliningClass, in the same way CheckLayoutFiles creates
    ''' CsLayouts.
    ''' </summary>
    <ComImport(), Guid("DC859BDE-C910-4F7D-A100-4E295DBEE155"), CoClass(GetType(COutliningClass))> _
    Public Interface COutlining
        Inherits _COutlining
    End Interface

    ''' <summary>
    ''' This creatable COM class has no class interface of its own, so every call goes through
    ''' _COutlining.
    ''' </summary>
    <ComImport(), Guid("7BCFEEC7-03AA-4D7A-90BE-4066F210E293"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COutliningClass
        Implements _COutlining, COutlining

        ''' <summary>
        ''' InternalCall with the Runtime code type means the empty body never runs. The runtime
        ''' forwards the call to the COM object, and the same holds for each method below.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _COutlining.Init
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
