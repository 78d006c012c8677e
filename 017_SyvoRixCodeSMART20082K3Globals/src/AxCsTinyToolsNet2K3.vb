Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the COfflineUpdate and CTabImages classes of the product's COM library
' AxCsTinyToolsNet2K3, which is not in the repository: only the members that CodeAutomation and
' CbrButtonInitializer call. The files name no IIDs, CLSIDs or enum values, so the GUIDs and the
' ETabPicture numbers are new.
Namespace Global.AxCsTinyToolsNet2K3

    <ComImport(), Guid("8B0E7C55-3D4A-4F0B-9D61-2E8A61C3B1A7"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COfflineUpdate
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings)
        Sub UpdateOfflineDatabases()
    End Interface

    <ComImport(), Guid("8B0E7C55-3D4A-4F0B-9D61-2E8A61C3B1A7"), CoClass(GetType(COfflineUpdateClass))> _
    Public Interface COfflineUpdate
        Inherits _COfflineUpdate
    End Interface

    <ComImport(), Guid("E2F4B9D0-6C71-4E38-A5B2-97D0F1C84E26"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COfflineUpdateClass
        Implements _COfflineUpdate, COfflineUpdate

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings) Implements _COfflineUpdate.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub UpdateOfflineDatabases() Implements _COfflineUpdate.UpdateOfflineDatabases
        End Sub
    End Class

    Public Enum ETabPicture
        etpOutliningExpand = 0
        etpClassView = 1
        etpObjectBrowser = 2
        etpDocumentOutline = 3
        etpPending = 4
        etpReferences = 5
        etpFind = 6
        etpXmlTools = 7
        etpPreview = 8
        etpToolbox = 9
        etpBlueInfoBubble = 10
        etpYellowSmileys = 11
        etpSourceIcon = 12
        etpXmlToSql = 13
        etpFilteredDgsMgr = 14
        etpTaskList = 15
    End Enum

    <ComImport(), Guid("4D93A0E1-B7C2-4A5F-8E16-0C3B7F2D9A58"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CTabImages
        Function GetTabImage(ByVal Picture As ETabPicture) As stdole.StdPicture
    End Interface

    <ComImport(), Guid("4D93A0E1-B7C2-4A5F-8E16-0C3B7F2D9A58"), CoClass(GetType(CTabImagesClass))> _
    Public Interface CTabImages
        Inherits _CTabImages
    End Interface

    <ComImport(), Guid("9A6C2E47-1F85-4B3D-B0E9-5D7A4C816F32"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CTabImagesClass
        Implements _CTabImages, CTabImages

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetTabImage(ByVal Picture As ETabPicture) As stdole.StdPicture Implements _CTabImages.GetTabImage
        End Function
    End Class

End Namespace
