Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CShowDiff class of the product's COM library AxCsTinyToolsNet2K5 (the differences viewer), which is not in the
' repository: only the members that SubsystemDifferences calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsTinyToolsNet2K5

    <ComImport(), Guid("6B02F2C8-4BCD-4D1D-AAD5-CDF29B578C69"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CShowDiff
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings)
        Sub Shutdown()
    End Interface

    <ComImport(), Guid("6B02F2C8-4BCD-4D1D-AAD5-CDF29B578C69"), CoClass(GetType(CShowDiffClass))> _
    Public Interface CShowDiff
        Inherits _CShowDiff
    End Interface

    <ComImport(), Guid("991F3871-3B66-491E-AD60-CE4614F9C9D9"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CShowDiffClass
        Implements _CShowDiff, CShowDiff

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings) Implements _CShowDiff.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CShowDiff.Shutdown
        End Sub
    End Class

End Namespace
