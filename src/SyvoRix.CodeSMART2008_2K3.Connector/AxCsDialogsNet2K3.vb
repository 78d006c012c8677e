Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsDialogsNet2K3 (dialogs), which is not in the repository: only the
' members that the connector (016) calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsDialogsNet2K3

    <ComImport(), Guid("C3DC9B15-0AF0-47CE-9953-1E3EDA6A9DF4"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CDialogs
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database)
        Sub ShowMCPBuffers()
    End Interface

    <ComImport(), Guid("C3DC9B15-0AF0-47CE-9953-1E3EDA6A9DF4"), CoClass(GetType(CDialogsClass))> _
    Public Interface CDialogs
        Inherits _CDialogs
    End Interface

    <ComImport(), Guid("1906A3BE-BF22-49E0-B16D-07CD63504621"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CDialogsClass
        Implements _CDialogs, CDialogs

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal DbCode As DAO.Database) Implements _CDialogs.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowMCPBuffers() Implements _CDialogs.ShowMCPBuffers
        End Sub

    End Class

End Namespace
