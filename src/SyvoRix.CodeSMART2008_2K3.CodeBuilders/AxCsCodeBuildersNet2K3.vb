Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CCodeBuildersNet class of the product's COM library AxCsCodeBuildersNet2K3 (code
' builders of CodeSMART 2008 for VS 2003), which is not in the repository: only the members that CodeBuilders
' calls. The files name no IIDs or CLSIDs, so the GUIDs are new, and ENewItem holds the three kinds of item that
' CodeBuilders asks for. Init takes its arguments by value (a ByRef interface marked [In, Out] reaches a managed
' stand-in as Nothing under Mono).
Namespace Global.AxCsCodeBuildersNet2K3

    Public Enum ENewItem
        PlaintextProperty = 1
        PlaintextMethod = 2
        InsertClass = 3
    End Enum

    <ComImport(), Guid("3A7D5C91-6E2B-4F08-8B13-C94E0D27A6F5"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CCodeBuildersNet
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace)
        Sub NewItem(ByVal OldElement As EnvDTE.CodeElement, ByVal NewItem As ENewItem)
        Sub NewSQLLongString()
        Sub SwitchAssignmentValues()
    End Interface

    <ComImport(), Guid("3A7D5C91-6E2B-4F08-8B13-C94E0D27A6F5"), CoClass(GetType(CCodeBuildersNetClass))> _
    Public Interface CCodeBuildersNet
        Inherits _CCodeBuildersNet
    End Interface

    <ComImport(), Guid("9E4B2F63-D81A-4C57-A6E0-5B39F7C12D84"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CCodeBuildersNetClass
        Implements _CCodeBuildersNet, CCodeBuildersNet

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database, ByVal DbTeam As DAO.Database, ByVal WorkspaceObject As DAO.Workspace) Implements _CCodeBuildersNet.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub NewItem(ByVal OldElement As EnvDTE.CodeElement, ByVal NewItem As ENewItem) Implements _CCodeBuildersNet.NewItem
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub NewSQLLongString() Implements _CCodeBuildersNet.NewSQLLongString
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SwitchAssignmentValues() Implements _CCodeBuildersNet.SwitchAssignmentValues
        End Sub
    End Class

End Namespace
