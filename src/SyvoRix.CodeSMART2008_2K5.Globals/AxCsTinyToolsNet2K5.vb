Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the COfflineUpdate, CTabImages, CStatus, CAutoSave and CAutoBackup classes of the product's COM library
' AxCsTinyToolsNet2K5, which is not in the repository: only the members that CodeAutomation,
' CbrButtonInitializer and the connector call. The files name no IIDs, CLSIDs or enum values, so
' the GUIDs and the ETabPicture numbers are new.
Namespace Global.AxCsTinyToolsNet2K5

    ''' <summary>
    ''' Each class in this library follows the same three-part pattern. An underscore interface
    ''' lists the members, a second interface with the same GUID carries CoClass, and a creatable
    ''' class implements both. Because the interface is ComImport, its members map to vtable slots
    ''' in declaration order, so adding, removing or reordering members shifts every later slot.
    ''' </summary>
    <ComImport(), Guid("1478A5DE-6076-4DD0-96B1-6DD39B863FE0"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COfflineUpdate
        ''' <summary>
        ''' The two settings objects arrive as HKCU first, then HKLM. Both have the same type, so
        ''' swapping them at a call site still compiles but hands the library the wrong store.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings)
        Sub UpdateOfflineDatabases()
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    ''' <summary>
    ''' Sharing the GUID with _COfflineUpdate makes this the same COM interface. The CoClass
    ''' attribute lets Visual Basic code write New COfflineUpdate and get a COfflineUpdateClass
    ''' instance, the same way SetWindowTabPicture writes New CTabImages.
    ''' </summary>
    <ComImport(), Guid("1478A5DE-6076-4DD0-96B1-6DD39B863FE0"), CoClass(GetType(COfflineUpdateClass))> _
    Public Interface COfflineUpdate
        Inherits _COfflineUpdate
    End Interface

    ''' <summary>
    ''' This GUID is the class ID used when the object is created. ClassInterfaceType.None stops the
    ''' runtime from generating a class interface, so callers reach the members only through
    ''' _COfflineUpdate.
    ''' </summary>
    <ComImport(), Guid("50866D55-C0EE-4697-BF50-EE3650718915"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COfflineUpdateClass
        Implements _COfflineUpdate, COfflineUpdate

        ''' <summary>
        ''' The empty bodies never run. InternalCall with MethodCodeType.Runtime hands each call to
        ''' the runtime, which forwards it to the COM object through the implemented interface slot.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal AppSettings_HKLM As CyvaTor.CAppSettings) Implements _COfflineUpdate.Init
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
    ''' The library receives only the numeric value, so the numbers, not the names, decide which
    ''' picture GetTabImage returns. SetWindowTabPicture maps fifteen EResImage values one to one
    ''' onto these fifteen members, so a member added here is reached only through a matching case
    ''' there.
    ''' </summary>
    Public Enum ETabPicture
        eBookmarks = 0
        eCodeExplorer = 1
        eCodeFlow = 2
        eCodeLibs = 3
        eControlsTree = 4
        eFindTypeRef = 5
        eFind1 = 6
        eFind2 = 7
        ePreviewXml = 8
        eReviewStrings = 9
        eSpelling = 10
        eVerifyComments = 11
        eXmlAnalyzer = 12
        eCodeAnalyzer = 13
        eDesignerAnalyzer = 14
    End Enum

    <ComImport(), Guid("69F6E1F3-B023-45BD-8F68-C7AA902EF1D4"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CTabImages
        ''' <summary>
        ''' SetWindowTabPicture passes the returned StdPicture straight to Window.SetTabPicture. For
        ''' example, ReviewStrings.CreateWindow passes eciReviewStrings, which arrives here as
        ''' eReviewStrings with value 9.
        ''' </summary>
        Function GetTabImage(ByVal Picture As ETabPicture) As stdole.StdPicture
    End Interface

    <ComImport(), Guid("69F6E1F3-B023-45BD-8F68-C7AA902EF1D4"), CoClass(GetType(CTabImagesClass))> _
    Public Interface CTabImages
        Inherits _CTabImages
    End Interface

    <ComImport(), Guid("BAE27790-0513-4343-9B0F-DF4849DBD698"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CTabImagesClass
        Implements _CTabImages, CTabImages

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetTabImage(ByVal Picture As ETabPicture) As stdole.StdPicture Implements _CTabImages.GetTabImage
        End Function
    End Class


    ''' <summary>
    ''' Unlike the first two interfaces, this one and the auto-save and auto-backup interfaces are
    ''' flagged only dual and dispatchable, not hidden or non-extensible.
    ''' </summary>
    <ComImport(), Guid("A05297B0-F940-4915-A778-95E2B7F160F1"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatus
        ''' <summary>
        ''' Init is the only member declared, so the DTE is the one input this object receives
        ''' through this declaration.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE)
    End Interface

    <ComImport(), Guid("A05297B0-F940-4915-A778-95E2B7F160F1"), CoClass(GetType(CStatusClass))> _
    Public Interface CStatus
        Inherits _CStatus
    End Interface

    ''' <summary>
    ''' As with the other classes, FCanCreate and ClassInterfaceType.None mean instances come from
    ''' New CStatus through the CoClass link.
    ''' </summary>
    <ComImport(), Guid("4B3C28CC-D1E3-4929-84F5-C9661F936CDB"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatusClass
        Implements _CStatus, CStatus

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE) Implements _CStatus.Init
        End Sub

    End Class

    ''' <summary>
    ''' Configure appears only on this interface. The StartIfNecessary and FullStop pair matches the
    ''' offline-update and auto-backup interfaces.
    ''' </summary>
    <ComImport(), Guid("5970D006-8DF1-4E6E-94EC-B1ACFAD6DF16"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoSave
        ''' <summary>
        ''' Only the HKCU settings are passed here, whereas the offline-update Init also takes the
        ''' HKLM store.
        ''' </summary>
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

        ''' <summary>
        ''' The parameter list must match the interface member exactly for Implements to bind. The
        ''' COM call goes through the interface's slot, not through this method's name.
        ''' </summary>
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

    ''' <summary>
    ''' This interface has the same shape as _CAutoSave without Configure: Init, then the
    ''' StartIfNecessary and FullStop pair.
    ''' </summary>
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

    ''' <summary>
    ''' This is the class ID used when New CAutoBackup creates the auto-backup object through the
    ''' CoClass link.
    ''' </summary>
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
