Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CFormatter class of the product's COM library AxCsFormatterNet2K3 (the code
' formatter and its sort options dialog), which is not in the repository: only the members that CSortProcedures
' and the connector (016) call. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsFormatterNet2K3

    <ComImport(), Guid("7A2C5E18-3F94-4B61-9D07-C8E1B4A63F52"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CFormatter
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal DbTeam As DAO.Database, ByVal DBEngineObject As DAO.DBEngine)
        Function SortProcedures() As Boolean
        Sub ReformatCode()
        Sub ReformatCodeUnattended()
    End Interface

    <ComImport(), Guid("7A2C5E18-3F94-4B61-9D07-C8E1B4A63F52"), CoClass(GetType(CFormatterClass))> _
    Public Interface CFormatter
        Inherits _CFormatter
    End Interface

    <ComImport(), Guid("D5B83F07-6E21-4C9A-B3F8-20A7E9C1D4B6"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CFormatterClass
        Implements _CFormatter, CFormatter

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal DbTeam As DAO.Database, ByVal DBEngineObject As DAO.DBEngine) Implements _CFormatter.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function SortProcedures() As Boolean Implements _CFormatter.SortProcedures
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ReformatCode() Implements _CFormatter.ReformatCode
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ReformatCodeUnattended() Implements _CFormatter.ReformatCodeUnattended
        End Sub
    End Class

End Namespace
