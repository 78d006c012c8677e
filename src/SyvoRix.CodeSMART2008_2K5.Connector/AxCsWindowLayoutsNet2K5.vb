Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsWindowLayoutsNet2K5 (window layouts manager), which is not in the repository: only the
' members that the connector calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsWindowLayoutsNet2K5

    <ComImport(), Guid("8A41AA11-C7FE-4C1A-A47A-E42C20BA8BD9"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CWindowLayouts
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings)
        Sub ShowManager()
    End Interface

    <ComImport(), Guid("8A41AA11-C7FE-4C1A-A47A-E42C20BA8BD9"), CoClass(GetType(CWindowLayoutsClass))> _
    Public Interface CWindowLayouts
        Inherits _CWindowLayouts
    End Interface

    <ComImport(), Guid("4530C112-C76B-4D99-9FCA-43E0200E8EBC"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CWindowLayoutsClass
        Implements _CWindowLayouts, CWindowLayouts

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings) Implements _CWindowLayouts.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowManager() Implements _CWindowLayouts.ShowManager
        End Sub

    End Class

End Namespace
