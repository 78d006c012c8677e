Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the COfflineUpdate, CTabImages, CAutoSave, CAutoBackup, CStatus and CFeedback classes of the
' product's COM library AxCsTinyToolsNet2K3, which is not in the repository: only the members that CodeAutomation,
' CbrButtonInitializer and the connector (016) call. The files name no IIDs, CLSIDs or enum values, so the GUIDs and the
' ETabPicture numbers are new.
Namespace Global.AxCsTinyToolsNet2K3

    ''' <summary>
    ''' Declares the COM interop types through which managed code creates and calls six classes of
    ''' the AxCsTinyToolsNet2K3 COM library. Each class uses the same three-part pattern: an
    ''' underscore interface that carries the members, a same-GUID interface whose CoClass attribute
    ''' lets VB code write New COfflineUpdate and get a COfflineUpdateClass, and the class itself,
    ''' whose GUID is the CLSID the runtime activates. The class methods have empty bodies, and the
    ''' runtime forwards each call through the interface to the COM object. COfflineUpdate,
    ''' CAutoSave and CAutoBackup take the DTE and settings objects in Init and expose
    ''' StartIfNecessary and FullStop, while CTabImages turns an ETabPicture value into a picture.
    ''' </summary>
    <ComImport(), Guid("8B0E7C55-3D4A-4F0B-9D61-2E8A61C3B1A7"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _COfflineUpdate
        ''' <summary>
        ''' The member order fixes the vtable slots of this dual interface, so it must match the COM
        ''' library's order. Inserting or reordering a member would make calls land on the wrong
        ''' method.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings)
        Sub UpdateOfflineDatabases()
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    ''' <summary>
    ''' This shares the GUID of _COfflineUpdate, so both types map to the same COM interface. Only
    ''' this one carries CoClass, which is what makes New COfflineUpdate legal in VB.
    ''' </summary>
    <ComImport(), Guid("8B0E7C55-3D4A-4F0B-9D61-2E8A61C3B1A7"), CoClass(GetType(COfflineUpdateClass))> _
    Public Interface COfflineUpdate
        Inherits _COfflineUpdate
    End Interface

    ''' <summary>
    ''' ClassInterfaceType.None means no class interface is generated, so callers reach the object
    ''' only through the interfaces it implements. This GUID is the CLSID used when the runtime
    ''' creates the COM object.
    ''' </summary>
    <ComImport(), Guid("E2F4B9D0-6C71-4E38-A5B2-97D0F1C84E26"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class COfflineUpdateClass
        Implements _COfflineUpdate, COfflineUpdate

        ''' <summary>
        ''' InternalCall with MethodCodeType.Runtime tells the runtime to supply the implementation.
        ''' The empty body never runs, and the call goes to the COM object's Init through
        ''' _COfflineUpdate.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings) Implements _COfflineUpdate.Init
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
    ''' Each value is passed unchanged to GetTabImage as the picture selector, so the numbers must
    ''' match what the COM library expects. Renumbering a member would fetch a different image.
    ''' </summary>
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
        etpCodeFlow = 16
    End Enum

    <ComImport(), Guid("4D93A0E1-B7C2-4A5F-8E16-0C3B7F2D9A58"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CTabImages
        ''' <summary>
        ''' The argument is marshalled as its underlying integer, and the result comes back as an
        ''' OLE picture object.
        ''' </summary>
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

    <ComImport(), Guid("4134B1C3-430B-422C-95B2-5B2BA5781654"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoSave
        ''' <summary>
        ''' This Init takes only the DTE and the HKCU settings object, unlike COfflineUpdate.Init,
        ''' which also takes the add-in and the HKLM settings. Callers must pass arguments in this
        ''' exact order and shape.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings)
        Sub Configure()
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    ''' <summary>
    ''' New CAutoSave creates a CAutoSaveClass through this CoClass link. The same pattern holds for
    ''' CAutoBackup, CStatus and CFeedback below.
    ''' </summary>
    <ComImport(), Guid("4134B1C3-430B-422C-95B2-5B2BA5781654"), CoClass(GetType(CAutoSaveClass))> _
    Public Interface CAutoSave
        Inherits _CAutoSave
    End Interface

    <ComImport(), Guid("A83969B5-25A6-47E6-BFF2-B4059FB08E9D"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAutoSaveClass
        Implements _CAutoSave, CAutoSave

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings) Implements _CAutoSave.Init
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

    <ComImport(), Guid("7B14440E-EA03-4DCC-8671-7C5820FAD8F0"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoBackup
        ''' <summary>
        ''' The signature matches _CAutoSave.Init, but it is a separate COM interface with its own
        ''' GUID, so the two are not interchangeable.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings)
        Sub StartIfNecessary()
        Sub FullStop()
    End Interface

    <ComImport(), Guid("7B14440E-EA03-4DCC-8671-7C5820FAD8F0"), CoClass(GetType(CAutoBackupClass))> _
    Public Interface CAutoBackup
        Inherits _CAutoBackup
    End Interface

    ''' <summary>
    ''' This is the CLSID for auto-backup activation. It differs from the interface GUID above, and
    ''' both must match the registered COM library or creation fails.
    ''' </summary>
    <ComImport(), Guid("EE621BE9-4E1C-4E22-855E-6BDDCA8A6B20"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAutoBackupClass
        Implements _CAutoBackup, CAutoBackup

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings) Implements _CAutoBackup.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub StartIfNecessary() Implements _CAutoBackup.StartIfNecessary
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub FullStop() Implements _CAutoBackup.FullStop
        End Sub
    End Class

    <ComImport(), Guid("5E3AD2B2-C345-4917-AF3E-2DE6FB1C1692"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatus
        ''' <summary>
        ''' Init here takes only the DTE, and this interface has no other member.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE)
    End Interface

    <ComImport(), Guid("5E3AD2B2-C345-4917-AF3E-2DE6FB1C1692"), CoClass(GetType(CStatusClass))> _
    Public Interface CStatus
        Inherits _CStatus
    End Interface

    <ComImport(), Guid("CD5FFAF8-685B-4A75-8A2F-F37BF46A3BEF"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatusClass
        Implements _CStatus, CStatus

        ''' <summary>
        ''' As in every class here, the body is empty and the runtime routes the call to the COM
        ''' object.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE) Implements _CStatus.Init
        End Sub
    End Class

    <ComImport(), Guid("1A79FC35-7945-4830-99CE-725CC971AA7E"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CFeedback
        ''' <summary>
        ''' SendFeedback is the only member and takes no arguments.
        ''' </summary>
        Sub SendFeedback()
    End Interface

    <ComImport(), Guid("1A79FC35-7945-4830-99CE-725CC971AA7E"), CoClass(GetType(CFeedbackClass))> _
    Public Interface CFeedback
        Inherits _CFeedback
    End Interface

    ''' <summary>
    ''' The layout matches the other classes: New CFeedback creates this class, and calls go through
    ''' _CFeedback.
    ''' </summary>
    <ComImport(), Guid("78C38B35-D69B-4AEA-811C-82E113751F60"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CFeedbackClass
        Implements _CFeedback, CFeedback

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SendFeedback() Implements _CFeedback.SendFeedback
        End Sub
    End Class

End Namespace
