Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsStatsNet10 (code statistics), which is not in the repository: only the
' members that the connector calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsStatsNet10

    <ComImport(), Guid("DD6088B9-2B01-4032-9795-1FADDEA0EF0F"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatistics
        Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal Scope As Integer, ByVal AppSettings_HKCU As DraraRen.CAppSettings)
        Function GetOption() As Boolean
        Sub DoAnalyze(ByVal Scope As Integer, ByVal ShowResults As Boolean)
    End Interface

    <ComImport(), Guid("DD6088B9-2B01-4032-9795-1FADDEA0EF0F"), CoClass(GetType(CStatisticsClass))> _
    Public Interface CStatistics
        Inherits _CStatistics
    End Interface

    <ComImport(), Guid("7F95CB82-9873-4F0B-8EBB-EA6C93083904"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatisticsClass
        Implements _CStatistics, CStatistics

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE80.DTE2, ByVal Scope As Integer, ByVal AppSettings_HKCU As DraraRen.CAppSettings) Implements _CStatistics.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetOption() As Boolean Implements _CStatistics.GetOption
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub DoAnalyze(ByVal Scope As Integer, ByVal ShowResults As Boolean) Implements _CStatistics.DoAnalyze
        End Sub

    End Class

End Namespace
