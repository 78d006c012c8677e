Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CXMLComments class of the product's COM library AxCsXmlCommentsNet2K5, which is not in
' the repository: only the members that XMLCommentsCommands calls (the templates manager).
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsXmlCommentsNet2K5

    <ComImport(), Guid("5B4492BA-47C2-453E-8EC9-162AD91C27E6"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CXMLComments
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
    End Interface

    <ComImport(), Guid("5B4492BA-47C2-453E-8EC9-162AD91C27E6"), CoClass(GetType(CXMLCommentsClass))> _
    Public Interface CXMLComments
        Inherits _CXMLComments
    End Interface

    <ComImport(), Guid("FCC87A29-A0EF-4FA9-B91D-1939442CB9A0"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CXMLCommentsClass
        Implements _CXMLComments, CXMLComments

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CXMLComments.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CustomizeTemplates() Implements _CXMLComments.CustomizeTemplates
        End Sub
    End Class

End Namespace
