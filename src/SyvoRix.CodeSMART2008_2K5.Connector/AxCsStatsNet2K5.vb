Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsStatsNet2K5 (code statistics), which is not in the repository: only the
' members that the connector calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsStatsNet2K5

    <ComImport(), Guid("9C806868-211D-4BC2-B043-0BA387C60F83"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatistics
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal Scope As Integer, ByVal AppSettings_HKCU As CyvaTor.CAppSettings)
        Function GetOption() As Boolean
        Sub DoAnalyze(ByVal Scope As Short)
    End Interface

    <ComImport(), Guid("9C806868-211D-4BC2-B043-0BA387C60F83"), CoClass(GetType(CStatisticsClass))> _
    Public Interface CStatistics
        Inherits _CStatistics
    End Interface

    <ComImport(), Guid("7D90B4F0-8FB3-43F8-85C8-B5355B55F776"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatisticsClass
        Implements _CStatistics, CStatistics

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal Scope As Integer, ByVal AppSettings_HKCU As CyvaTor.CAppSettings) Implements _CStatistics.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetOption() As Boolean Implements _CStatistics.GetOption
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub DoAnalyze(ByVal Scope As Short) Implements _CStatistics.DoAnalyze
        End Sub

    End Class

End Namespace
