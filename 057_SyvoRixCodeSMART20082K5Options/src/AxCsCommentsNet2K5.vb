Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CComments class of the product's COM library AxCsCommentsNet2K5, which is not in
' the repository: only the members that the Standard Comments option pane calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsCommentsNet2K5

    <ComImport(), Guid("5C0E2B8D-7A14-4F3B-9D61-2E84B1C7A905"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CComments
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
        Sub Shutdown()
    End Interface

    <ComImport(), Guid("5C0E2B8D-7A14-4F3B-9D61-2E84B1C7A905"), CoClass(GetType(CCommentsClass))> _
    Public Interface CComments
        Inherits _CComments
    End Interface

    <ComImport(), Guid("A3F96D27-0B5E-4C88-8E12-6D47C9B03F1A"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CCommentsClass
        Implements _CComments, CComments

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CComments.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CustomizeTemplates() Implements _CComments.CustomizeTemplates
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CComments.Shutdown
        End Sub
    End Class

End Namespace
