Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsAdvCodeBuildersNet2K3 (the advanced code builders' options
' of CodeSMART 2008 for VS 2003), which is not in the repository: only the members that ConversionMethodsOpsClass
' calls. The files name no IIDs or CLSIDs, so the GUIDs are new. No job starts ConversionMethodsOpsClass, so the
' component has no stand-in.
Namespace Global.AxCsAdvCodeBuildersNet2K3

    ''' <summary>A type to convert to and from; an operator is 1 explicit, 2 implicit, else none.</summary>
    <ComImport(), Guid("5C0E7B21-9A4D-4F63-B8E2-17D6A3F90C48"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface ConvDataItem
        ReadOnly Property TypeName() As String
        ReadOnly Property FromTypeOperator() As Integer
        ReadOnly Property ToTypeOperator() As Integer
    End Interface

    <ComImport(), Guid("A4E19F07-3B6C-4D2E-9F81-6C5B0D7E2A93"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface ConvDataItems
    End Interface

    <ComImport(), Guid("E7B3D015-62AF-4C98-A1D4-8F0C39B5E6A2"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAdvCodeBuilders
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings)
        Function GetOption() As ConvDataItems
    End Interface

    <ComImport(), Guid("E7B3D015-62AF-4C98-A1D4-8F0C39B5E6A2"), CoClass(GetType(CAdvCodeBuildersClass))> _
    Public Interface CAdvCodeBuilders
        Inherits _CAdvCodeBuilders
    End Interface

    <ComImport(), Guid("2F6A8C49-D07E-4B15-93C6-B1E54A2D7F08"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CAdvCodeBuildersClass
        Implements _CAdvCodeBuilders, CAdvCodeBuilders

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings) Implements _CAdvCodeBuilders.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function GetOption() As ConvDataItems Implements _CAdvCodeBuilders.GetOption
        End Function
    End Class

End Namespace
