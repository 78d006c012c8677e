Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CXMLComments class of the product's COM library AxCsXMLCommentsNet2K3, which is not in
' the repository: only the members that the XML Comments option pane calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsXMLCommentsNet2K3

    <ComImport(), Guid("A5795D10-7C04-479D-9E5E-622827E6FC01"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CXMLComments
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
    End Interface

    <ComImport(), Guid("A5795D10-7C04-479D-9E5E-622827E6FC01"), CoClass(GetType(CXMLCommentsClass))> _
    Public Interface CXMLComments
        Inherits _CXMLComments
    End Interface

    <ComImport(), Guid("923CC1F1-D44F-4249-846C-C8828DBFE616"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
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
