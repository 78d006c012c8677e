Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CFormatter class of the product's COM library AxCsFormatterNet2K5 (the code formatter and its sort options dialog), which is not in the
' repository: only the members that CSortProcedures calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsFormatterNet2K5

    ''' <summary>
    ''' Calls from .NET go through this dual interface's vtable, whose slots follow the order of the
    ''' members below, so members must keep this order and none may be inserted between them.
    ''' </summary>
    <ComImport(), Guid("D97F81F4-087A-43C1-BA56-F97767853A86"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CFormatter
        ''' <summary>
        ''' GetOptions passes m_PrivDBEngine or m_DBEngine as the last argument, depending on
        ''' m_bUsePrivateDBEngine, and both reach this DAO.DBEngine parameter.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal DbTeam As DAO.Database, ByVal DBEngineObject As DAO.DBEngine)
        ''' <summary>
        ''' CSortProcedures.GetOptions calls Init first and then this; a False result makes it
        ''' return at once without reading settings or sorting.
        ''' </summary>
        Function SortProcedures() As Boolean
        Sub ReformatCode()
        Sub ReformatCodeUnattended()
    End Interface

    ''' <summary>
    ''' The CoClass attribute lets code write New CFormatter, as GetOptions does; the runtime then
    ''' creates CFormatterClass and hands back this interface.
    ''' </summary>
    <ComImport(), Guid("D97F81F4-087A-43C1-BA56-F97767853A86"), CoClass(GetType(CFormatterClass))> _
    Public Interface CFormatter
        Inherits _CFormatter
    End Interface

    ''' <summary>
    ''' The runtime creates the COM object from this class's GUID; with ClassInterfaceType.None no
    ''' class interface is exposed, so callers reach it only through the listed interfaces.
    ''' </summary>
    <ComImport(), Guid("285B7278-A686-455B-B5EC-F05FBD019CF2"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CFormatterClass
        Implements _CFormatter, CFormatter

        ''' <summary>
        ''' InternalCall with MethodCodeType.Runtime keeps each body empty; the runtime forwards the
        ''' call to the COM object instead.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal DbTeam As DAO.Database, ByVal DBEngineObject As DAO.DBEngine) Implements _CFormatter.Init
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
