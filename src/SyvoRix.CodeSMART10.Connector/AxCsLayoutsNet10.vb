Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsLayoutsNet10 (result pane grid layouts), which is not in the repository: only the
' members that the connector calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsLayoutsNet10

    Public Enum LayoutType
        v7lytPLNFILE = 0
        v7lytPLPFILE = 1
        v7lytSPCCMTFILE = 2
        v7lytSPCProjectFILE = 3
        v7lytXREFFILE = 4
        v7lytXREFSTRING = 5
        v7lytXREFPOSTN = 6
        v7lytRVSTRFILE = 7
        v7lytRVSTRSOURCE = 8
        v7lytSPELLSUMMARY = 9
        v7lytSPELLRESULT = 10
        v7lytBMKLIST = 11
        v7lytBMKDEST = 12
        v7lytCMTRESULT = 13
        v7lytCRFFILE = 14
        v7lytCAFILE = 15
        v7lytDAFILE = 16
    End Enum

    <ComImport(), Guid("C1AB3B1F-020E-47B9-AF75-6A23F208CE00"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CsLayouts
        Sub SaveLayoutAs(ByVal Layout As LayoutType, ByVal FileName As String, ByVal Overwrite As Boolean)
    End Interface

    <ComImport(), Guid("C1AB3B1F-020E-47B9-AF75-6A23F208CE00"), CoClass(GetType(CsLayoutsClass))> _
    Public Interface CsLayouts
        Inherits _CsLayouts
    End Interface

    <ComImport(), Guid("1BA4F6B5-B7C1-4999-8260-26FC042F5DE4"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CsLayoutsClass
        Implements _CsLayouts, CsLayouts

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SaveLayoutAs(ByVal Layout As LayoutType, ByVal FileName As String, ByVal Overwrite As Boolean) Implements _CsLayouts.SaveLayoutAs
        End Sub

    End Class

End Namespace
