Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsDialogsNet10 (dialogs), which is not in the repository: only the
' members that the connector calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsDialogsNet10

    <ComImport(), Guid("1C792C0F-A3D4-48F5-B9AD-BEAA2F58E883"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CDialogs
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal DbCode As DAO.Database)
        Sub ShowMCPBuffers()
    End Interface

    <ComImport(), Guid("1C792C0F-A3D4-48F5-B9AD-BEAA2F58E883"), CoClass(GetType(CDialogsClass))> _
    Public Interface CDialogs
        Inherits _CDialogs
    End Interface

    <ComImport(), Guid("C6B2C4B0-D628-4741-9EEB-94BB4EBA98E4"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CDialogsClass
        Implements _CDialogs, CDialogs

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal AppSettings_HKCU As DraraRen.CAppSettings, ByVal DbCode As DAO.Database) Implements _CDialogs.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowMCPBuffers() Implements _CDialogs.ShowMCPBuffers
        End Sub

    End Class

End Namespace
