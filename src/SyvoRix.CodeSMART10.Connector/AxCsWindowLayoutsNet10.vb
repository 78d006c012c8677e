Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsWindowLayoutsNet10 (window layouts), which is not in the repository: only the
' members that the connector calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsWindowLayoutsNet10

    <ComImport(), Guid("0AAE2937-4C38-4384-A2E5-7ECAEB29273E"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CWindowLayouts
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AppSettings_HKCU As DraraRen.CAppSettings)
        Sub ShowManager()
    End Interface

    <ComImport(), Guid("0AAE2937-4C38-4384-A2E5-7ECAEB29273E"), CoClass(GetType(CWindowLayoutsClass))> _
    Public Interface CWindowLayouts
        Inherits _CWindowLayouts
    End Interface

    <ComImport(), Guid("0293E65B-11CE-438E-8230-BDCC7BFD5882"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CWindowLayoutsClass
        Implements _CWindowLayouts, CWindowLayouts

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AppSettings_HKCU As DraraRen.CAppSettings) Implements _CWindowLayouts.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowManager() Implements _CWindowLayouts.ShowManager
        End Sub

    End Class

End Namespace
