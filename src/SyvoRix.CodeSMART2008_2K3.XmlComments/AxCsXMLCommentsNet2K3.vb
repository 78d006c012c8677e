Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CXMLComments class of the product's COM library AxCsXMLCommentsNet2K3, which is not in
' the repository: only the members that XMLCommentsCommands calls (the templates manager), as 079 declares the 2K5 one.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsXMLCommentsNet2K3

    <ComImport(), Guid("B30DCE1B-5EE1-46D7-8FE2-2BFD894B4CDD"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CXMLComments
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
    End Interface

    <ComImport(), Guid("B30DCE1B-5EE1-46D7-8FE2-2BFD894B4CDD"), CoClass(GetType(CXMLCommentsClass))> _
    Public Interface CXMLComments
        Inherits _CXMLComments
    End Interface

    <ComImport(), Guid("13EC4AE4-888C-4734-A5C0-D3F6B28C71D6"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CXMLCommentsClass
        Implements _CXMLComments, CXMLComments

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CXMLComments.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CustomizeTemplates() Implements _CXMLComments.CustomizeTemplates
        End Sub
    End Class

End Namespace
