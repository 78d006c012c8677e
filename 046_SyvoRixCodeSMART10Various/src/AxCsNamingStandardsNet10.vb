Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CNameBuilder class of the product's COM library AxCsNamingStandardsNet10 (the
' naming standards engine), which is not in the repository: only the members that NewControlSpyForm calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsNamingStandardsNet10

    <ComImport(), Guid("7EA6CF65-38CD-427C-AB1E-2056024DB8BB"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CNameBuilder
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Function GetStdControlName(ByVal ControlName As String, ByVal ClassName As String, ByVal FileType As DraraRen.EFileType) As String
    End Interface

    <ComImport(), Guid("7EA6CF65-38CD-427C-AB1E-2056024DB8BB"), CoClass(GetType(CNameBuilderClass))> _
    Public Interface CNameBuilder
        Inherits _CNameBuilder
    End Interface

    <ComImport(), Guid("A2EB0B89-61C6-4558-BA84-CAB188322271"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CNameBuilderClass
        Implements _CNameBuilder, CNameBuilder

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CNameBuilder.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetStdControlName(ByVal ControlName As String, ByVal ClassName As String, ByVal FileType As DraraRen.EFileType) As String Implements _CNameBuilder.GetStdControlName
        End Function
    End Class

End Namespace
