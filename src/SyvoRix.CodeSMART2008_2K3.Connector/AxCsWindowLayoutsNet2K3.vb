Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsWindowLayoutsNet2K3 (window layouts), which is not in the repository: only the
' members that the connector (016) calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsWindowLayoutsNet2K3

    <ComImport(), Guid("37166126-A1DF-41D1-9ACA-777CCD01BE95"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CWindowLayouts
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings)
        Sub ShowManager()
    End Interface

    <ComImport(), Guid("37166126-A1DF-41D1-9ACA-777CCD01BE95"), CoClass(GetType(CWindowLayoutsClass))> _
    Public Interface CWindowLayouts
        Inherits _CWindowLayouts
    End Interface

    <ComImport(), Guid("A9F2CAB4-C012-4A48-B942-AEF5F3260A59"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CWindowLayoutsClass
        Implements _CWindowLayouts, CWindowLayouts

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings) Implements _CWindowLayouts.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowManager() Implements _CWindowLayouts.ShowManager
        End Sub

    End Class

End Namespace
