Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsOutliningNet10 (code outlining), which is not in the repository: only the
' members that the connector calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsOutliningNet10

    ''' <summary>
    ''' Members are listed in the COM interface's slot order, so reordering them or inserting one in
    ''' the middle changes which native method each early-bound call reaches.
    ''' </summary>
    <ComImport(), Guid("9ACEB376-A347-47D1-A170-544C088E6193"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COutlining
        ''' <summary>
        ''' Arguments reach the native Init by position, so the order and types of these seven
        ''' parameters must match the library's own declaration.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CollapseDefinitions()
        Sub CollapseAllRegions()
        Sub CollapseAllXRegions()
        Sub CreateRegionFromSelection()
        Sub CreateXRegionFromSelection()
    End Interface

    ''' <summary>
    ''' This shares the GUID of _COutlining, so both name one COM interface, and the CoClass
    ''' attribute lets callers write New COutlining to get a COutliningClass instance.
    ''' </summary>
    <ComImport(), Guid("9ACEB376-A347-47D1-A170-544C088E6193"), CoClass(GetType(COutliningClass))> _
    Public Interface COutlining
        Inherits _COutlining
    End Interface

    ''' <summary>
    ''' With ClassInterface None, the runtime generates no class interface, so COM clients see this
    ''' object through _COutlining.
    ''' </summary>
    <ComImport(), Guid("2D0567C1-1255-4644-B03C-9DB12208AFD8"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COutliningClass
        Implements _COutlining, COutlining

        ''' <summary>
        ''' The empty bodies never run, because InternalCall with the Runtime code type hands each
        ''' call to the COM object behind the wrapper.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _COutlining.Init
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

        ''' <summary>
        ''' A member added to _COutlining needs a matching stub here, with the same attributes and
        ''' Implements clause.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CreateXRegionFromSelection() Implements _COutlining.CreateXRegionFromSelection
        End Sub

    End Class

End Namespace
