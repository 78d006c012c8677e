Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CFormatter class of the product's COM library AxCsFormatterNet10 (the code
' formatter and its sort options dialog), which is not in the repository: only the members that CSortProcedures
' calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsFormatterNet10

    ''' <summary>
    ''' _CFormatter is the dual interface the COM object exposes. In an interop interface the order
    ''' of members fixes their vtable slots, so members must not be reordered or inserted between
    ''' existing ones.
    ''' </summary>
    <ComImport(), Guid("F0E3EB06-E84E-4809-B123-E2DA8EF6987B"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CFormatter
        ''' <summary>
        ''' CSortProcedures.GetOptions calls Init first, passing either its private DB engine or the
        ''' shared DBEngine as the last argument, and only then calls SortProcedures.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal DbTeam As DAO.Database, ByVal DBEngineObject As DAO.DBEngine)
        ''' <summary>
        ''' GetOptions runs a sort only when this returns True, and then reads the scope to sort
        ''' from the LastSortingScope setting.
        ''' </summary>
        Function SortProcedures() As Boolean
        Sub ReformatCode()
        Sub ReformatCodeUnattended()
    End Interface

    ''' <summary>
    ''' Sharing the GUID of _CFormatter and naming CFormatterClass as its CoClass lets callers write
    ''' New CFormatter, which creates a CFormatterClass instance.
    ''' </summary>
    <ComImport(), Guid("F0E3EB06-E84E-4809-B123-E2DA8EF6987B"), CoClass(GetType(CFormatterClass))> _
    Public Interface CFormatter
        Inherits _CFormatter
    End Interface

    <ComImport(), Guid("BCD8B2C9-16C1-468E-A692-9968E1E82999"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CFormatterClass
        Implements _CFormatter, CFormatter

        ''' <summary>
        ''' InternalCall with the Runtime code type leaves these bodies empty, and the runtime
        ''' routes each call to the COM object instead.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal DbTeam As DAO.Database, ByVal DBEngineObject As DAO.DBEngine) Implements _CFormatter.Init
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
