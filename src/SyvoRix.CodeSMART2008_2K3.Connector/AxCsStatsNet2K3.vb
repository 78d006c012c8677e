Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsStatsNet2K3 (code statistics), which is not in the repository: only the
' members that the connector (016) calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsStatsNet2K3

    ''' <summary>
    ''' The same slot rule applies here: these three members keep their declaration order, which
    ''' fixes their vtable positions.
    ''' </summary>
    <ComImport(), Guid("CD0A0BB6-E8A3-4E6D-813D-BDCBC13A895C"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CStatistics
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal Scope As Integer, ByVal AppSettings_HKCU As SolvaRen.CAppSettings)
        ''' <summary>
        ''' GetOption takes no arguments and returns the Boolean that the COM call gives back.
        ''' </summary>
        Function GetOption() As Boolean
        Sub DoAnalyze(ByVal Scope As Integer, ByVal ShowResults As Boolean, ByVal Unattended As Boolean)
    End Interface

    ''' <summary>
    ''' The CoClass attribute lets New CStatistics() create a CStatisticsClass that is reached
    ''' through this interface.
    ''' </summary>
    <ComImport(), Guid("CD0A0BB6-E8A3-4E6D-813D-BDCBC13A895C"), CoClass(GetType(CStatisticsClass))> _
    Public Interface CStatistics
        Inherits _CStatistics
    End Interface

    <ComImport(), Guid("2B36F2BF-39B2-489E-94EA-6C85D7B1518F"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CStatisticsClass
        Implements _CStatistics, CStatistics

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal Scope As Integer, ByVal AppSettings_HKCU As SolvaRen.CAppSettings) Implements _CStatistics.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetOption() As Boolean Implements _CStatistics.GetOption
        End Function

        ''' <summary>
        ''' DoAnalyze takes its own Integer Scope, separate from the one given to Init. Scope,
        ''' ShowResults and Unattended are passed unchanged to the COM object.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub DoAnalyze(ByVal Scope As Integer, ByVal ShowResults As Boolean, ByVal Unattended As Boolean) Implements _CStatistics.DoAnalyze
        End Sub

    End Class

End Namespace
