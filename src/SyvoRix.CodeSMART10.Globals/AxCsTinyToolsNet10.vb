Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the COfflineUpdate, CAutoSave, CAutoBackup and CStatus classes of the product's COM library
' AxCsTinyToolsNet10, which is not in the repository: only the members that CodeAutomation and the connector call.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsTinyToolsNet10

    ''' <summary>
    ''' Member order is the vtable order of the COM interface, as calls through a dual ComImport
    ''' interface bind by slot position; unlike _CAutoSave, _CAutoBackup and _CStatus, this one also
    ''' carries FHidden and FNonExtensible.
    ''' </summary>
    <ComImport(), Guid("8D0E6A47-3B19-4C2E-9F5A-61C7B2E4D903"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COfflineUpdate
        ''' <summary>
        ''' CodeAutomation.UpdateOfflineDatabases creates the class, calls Init with Nothing for the
        ''' add-in and the HKLM settings, and then calls UpdateOfflineDatabases on the same object.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal AppSettings_HKLM As DraraRen.CAppSettings)
        Sub UpdateOfflineDatabases()
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    ''' <summary>
    ''' Same GUID as _COfflineUpdate, so both name one COM interface; CoClass lets New
    ''' COfflineUpdate create a COfflineUpdateClass.
    ''' </summary>
    <ComImport(), Guid("8D0E6A47-3B19-4C2E-9F5A-61C7B2E4D903"), CoClass(GetType(COfflineUpdateClass))> _
    Public Interface COfflineUpdate
        Inherits _COfflineUpdate
    End Interface

    ''' <summary>
    ''' The class id used for creation; only the implemented interfaces are exposed, and FCanCreate
    ''' marks it creatable.
    ''' </summary>
    <ComImport(), Guid("2F6B9C31-7A4D-4E85-B1C0-94D3E8A75F26"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COfflineUpdateClass
        Implements _COfflineUpdate, COfflineUpdate

        ''' <summary>
        ''' Runtime-implemented: each empty body is replaced by a call through _COfflineUpdate to
        ''' the COM object.
        ''' </summary>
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

    ''' <summary>
    ''' Declares no Init, so through this declaration nothing is handed to the object before
    ''' Configure or StartIfNecessary.
    ''' </summary>
    <ComImport(), Guid("5B1E7C02-64A9-4D3B-8E21-0F7A3C9D4E51"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoSave
        Sub Configure()
        ''' <summary>
        ''' Names shared across interfaces do not share slots: StartIfNecessary is third in
        ''' _COfflineUpdate, second here after Configure, and first in _CAutoBackup.
        ''' </summary>
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    <ComImport(), Guid("5B1E7C02-64A9-4D3B-8E21-0F7A3C9D4E51"), CoClass(GetType(CAutoSaveClass))> _
    Public Interface CAutoSave
        Inherits _CAutoSave
    End Interface

    ''' <summary>
    ''' Same pattern as COfflineUpdateClass: a distinct class id, only its interfaces exposed, and
    ''' runtime-forwarded empty bodies.
    ''' </summary>
    <ComImport(), Guid("9A4C2E17-3D85-4F60-B7E2-1C8D5F3A6B24"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAutoSaveClass
        Implements _CAutoSave, CAutoSave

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

    ''' <summary>
    ''' Only two members, so StartIfNecessary and FullStop take this interface's first two slots.
    ''' </summary>
    <ComImport(), Guid("C3F85A61-2B7E-4A19-9D04-6E1B8C7F2A35"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoBackup
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    <ComImport(), Guid("C3F85A61-2B7E-4A19-9D04-6E1B8C7F2A35"), CoClass(GetType(CAutoBackupClass))> _
    Public Interface CAutoBackup
        Inherits _CAutoBackup
    End Interface

    ''' <summary>
    ''' Creatable class paired with _CAutoBackup; its methods are forwarded by the runtime like the
    ''' others in this namespace.
    ''' </summary>
    <ComImport(), Guid("7E2D9B40-8C16-4B5A-A3F7-5D0C1E9B8A62"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAutoBackupClass
        Implements _CAutoBackup, CAutoBackup

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub StartIfNecessary() Implements _CAutoBackup.StartIfNecessary
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub FullStop() Implements _CAutoBackup.FullStop
        End Sub
    End Class

    ''' <summary>
    ''' A single member whose Init takes only the IDE object, unlike the four-argument Init of
    ''' _COfflineUpdate.
    ''' </summary>
    <ComImport(), Guid("E8A13F57-0C4B-4D92-86E5-3B7F1A2C9D08"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatus
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2)
    End Interface

    <ComImport(), Guid("E8A13F57-0C4B-4D92-86E5-3B7F1A2C9D08"), CoClass(GetType(CStatusClass))> _
    Public Interface CStatus
        Inherits _CStatus
    End Interface

    ''' <summary>
    ''' Creatable class behind CStatus; CStatus shares the _CStatus GUID, so New CStatus creates
    ''' this class.
    ''' </summary>
    <ComImport(), Guid("1D6B8F23-95A7-4C3E-B02D-7F4E6A1C5B93"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatusClass
        Implements _CStatus, CStatus

        ''' <summary>
        ''' Empty body; the runtime forwards the call to the COM object's Init through _CStatus.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2) Implements _CStatus.Init
        End Sub
    End Class

End Namespace
