Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the COfflineUpdate class of the product's COM library AxCsTinyToolsNet10,
' which is not in the repository: only the members that CodeAutomation and the connector call.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsTinyToolsNet10

    <ComImport(), Guid("8D0E6A47-3B19-4C2E-9F5A-61C7B2E4D903"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COfflineUpdate
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings)
        Sub UpdateOfflineDatabases()
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    <ComImport(), Guid("8D0E6A47-3B19-4C2E-9F5A-61C7B2E4D903"), CoClass(GetType(COfflineUpdateClass))> _
    Public Interface COfflineUpdate
        Inherits _COfflineUpdate
    End Interface

    <ComImport(), Guid("2F6B9C31-7A4D-4E85-B1C0-94D3E8A75F26"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COfflineUpdateClass
        Implements _COfflineUpdate, COfflineUpdate

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings) Implements _COfflineUpdate.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub UpdateOfflineDatabases() Implements _COfflineUpdate.UpdateOfflineDatabases
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub StartIfNecessary() Implements _COfflineUpdate.StartIfNecessary
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub FullStop() Implements _COfflineUpdate.FullStop
        End Sub
    End Class

End Namespace
