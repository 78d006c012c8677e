Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CXMLComments class of the product's COM library AxCsXmlCommentsNet10, which is not in
' the repository: only the members that the XML Comments option pane calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsXmlCommentsNet10

    <ComImport(), Guid("A6FA5CFA-7443-42A1-AB47-F6D716A66FFB"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CXMLComments
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub CustomizeTemplates()
    End Interface

    <ComImport(), Guid("A6FA5CFA-7443-42A1-AB47-F6D716A66FFB"), CoClass(GetType(CXMLCommentsClass))> _
    Public Interface CXMLComments
        Inherits _CXMLComments
    End Interface

    <ComImport(), Guid("C2DF081A-7E4F-4911-AA3B-33FED12F5C4C"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CXMLCommentsClass
        Implements _CXMLComments, CXMLComments

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CXMLComments.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CustomizeTemplates() Implements _CXMLComments.CustomizeTemplates
        End Sub
    End Class

End Namespace
