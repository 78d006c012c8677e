Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsTinyToolsNet2K5 (tiny tools: status, auto save and auto backup; COfflineUpdate stands in 026), which is not in the repository: only the
' members that the connector calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsTinyToolsNet2K5

    <ComImport(), Guid("A05297B0-F940-4915-A778-95E2B7F160F1"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatus
        Sub Init(ByVal DTEObject As EnvDTE.DTE)
    End Interface

    <ComImport(), Guid("A05297B0-F940-4915-A778-95E2B7F160F1"), CoClass(GetType(CStatusClass))> _
    Public Interface CStatus
        Inherits _CStatus
    End Interface

    <ComImport(), Guid("4B3C28CC-D1E3-4929-84F5-C9661F936CDB"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatusClass
        Implements _CStatus, CStatus

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE) Implements _CStatus.Init
        End Sub

    End Class

    <ComImport(), Guid("5970D006-8DF1-4E6E-94EC-B1ACFAD6DF16"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoSave
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings)
        Sub Configure()
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    <ComImport(), Guid("5970D006-8DF1-4E6E-94EC-B1ACFAD6DF16"), CoClass(GetType(CAutoSaveClass))> _
    Public Interface CAutoSave
        Inherits _CAutoSave
    End Interface

    <ComImport(), Guid("72500C9D-130A-4ECE-A6A8-14F9C9C83F4A"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAutoSaveClass
        Implements _CAutoSave, CAutoSave

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings) Implements _CAutoSave.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Configure() Implements _CAutoSave.Configure
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub StartIfNecessary() Implements _CAutoSave.StartIfNecessary
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub FullStop() Implements _CAutoSave.FullStop
        End Sub

    End Class

    <ComImport(), Guid("E5DA2152-1873-49F4-9590-737471D52DDC"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoBackup
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings)
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    <ComImport(), Guid("E5DA2152-1873-49F4-9590-737471D52DDC"), CoClass(GetType(CAutoBackupClass))> _
    Public Interface CAutoBackup
        Inherits _CAutoBackup
    End Interface

    <ComImport(), Guid("300B7D0B-0385-42E2-8245-B862A96359BF"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAutoBackupClass
        Implements _CAutoBackup, CAutoBackup

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings) Implements _CAutoBackup.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub StartIfNecessary() Implements _CAutoBackup.StartIfNecessary
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub FullStop() Implements _CAutoBackup.FullStop
        End Sub

    End Class

End Namespace
