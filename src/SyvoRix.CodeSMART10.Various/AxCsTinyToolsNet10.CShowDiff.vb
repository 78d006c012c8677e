Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CShowDiff class of the product's COM library AxCsTinyToolsNet10, which is not in
' the repository: only the members that SubsystemDifferences calls. The files name no IIDs or CLSIDs, so the
' GUIDs are new.
Namespace Global.AxCsTinyToolsNet10

    <ComImport(), Guid("8FDC4223-208B-4026-8AFB-7F7EBF3930B8"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CShowDiff
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AppSettings_HKCU As DraraRen.CAppSettings)
        Sub Shutdown()
    End Interface

    <ComImport(), Guid("8FDC4223-208B-4026-8AFB-7F7EBF3930B8"), CoClass(GetType(CShowDiffClass))> _
    Public Interface CShowDiff
        Inherits _CShowDiff
    End Interface

    <ComImport(), Guid("D3C1453A-550F-42BA-BD1C-A13F16E18EBA"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CShowDiffClass
        Implements _CShowDiff, CShowDiff

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AppSettings_HKCU As DraraRen.CAppSettings) Implements _CShowDiff.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CShowDiff.Shutdown
        End Sub
    End Class

End Namespace
