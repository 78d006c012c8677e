Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CShowDiff class of the product's COM library AxCsTinyToolsNet2K3, which is not in
' the repository: only the members that SubsystemDifferences calls. The files name no IIDs or CLSIDs, so the
' GUIDs are new.
Namespace Global.AxCsTinyToolsNet2K3

    <ComImport(), Guid("5B0C9F31-6E2A-4D8C-A7F4-1E93B2D6C580"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CShowDiff
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings)
        Sub Shutdown()
    End Interface

    <ComImport(), Guid("5B0C9F31-6E2A-4D8C-A7F4-1E93B2D6C580"), CoClass(GetType(CShowDiffClass))> _
    Public Interface CShowDiff
        Inherits _CShowDiff
    End Interface

    <ComImport(), Guid("A4E27D18-93C5-4B6F-8E01-C7D5F2A9B364"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CShowDiffClass
        Implements _CShowDiff, CShowDiff

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings) Implements _CShowDiff.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CShowDiff.Shutdown
        End Sub
    End Class

End Namespace
