Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsDialogsNet2K5 (dialogs), which is not in the repository: only the
' members that the connector calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsDialogsNet2K5

    <ComImport(), Guid("40BE6E93-6757-472D-B278-339B3FF43928"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CDialogs
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database)
        Sub ShowMCPBuffers()
    End Interface

    <ComImport(), Guid("40BE6E93-6757-472D-B278-339B3FF43928"), CoClass(GetType(CDialogsClass))> _
    Public Interface CDialogs
        Inherits _CDialogs
    End Interface

    <ComImport(), Guid("C60D4459-00F2-454E-AD66-B02AEE778827"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CDialogsClass
        Implements _CDialogs, CDialogs

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As CyvaTor.CAppSettings, ByVal DbCode As DAO.Database) Implements _CDialogs.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowMCPBuffers() Implements _CDialogs.ShowMCPBuffers
        End Sub

    End Class

End Namespace
