Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsLayoutsNet2K3 (result pane grid layouts) of the VS 2003 edition, which is not in the repository: only the
' members that the connector (016) calls.
' The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsLayoutsNet2K3

    Public Enum LayoutType
        iwfresh0_html = 0
        iwfresh1_vs = 1
        iwfresh2_sp = 2
        iwsrchparsed_sp = 3
        iwsrchraw0_html = 4
        iwsrchraw1_vs = 5
        iwsrchraw2_sp = 6
        iwshared0_html = 7
        iwshared1_vs = 8
        iwcodechg0_html = 9
        iwcodechg1_vs = 10
        iwbmks0_html = 11
        iwbmks1_vs = 12
        iwxml0_html = 13
        iwxml1_vs = 14
        iwcodeanalysis_vs = 15
        iwdesigneranalysis_vs = 16
    End Enum

    <ComImport(), Guid("3FCF9C7F-FCAA-4459-BFEF-EFFFE4E4DA51"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CsLayouts
        Sub SaveLayoutAs(ByVal Layout As LayoutType, ByVal FileName As String, ByVal Overwrite As Boolean)
    End Interface

    <ComImport(), Guid("3FCF9C7F-FCAA-4459-BFEF-EFFFE4E4DA51"), CoClass(GetType(CsLayoutsClass))> _
    Public Interface CsLayouts
        Inherits _CsLayouts
    End Interface

    <ComImport(), Guid("4BFA3814-8D10-4CE9-B727-7E359DD5B301"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CsLayoutsClass
        Implements _CsLayouts, CsLayouts

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SaveLayoutAs(ByVal Layout As LayoutType, ByVal FileName As String, ByVal Overwrite As Boolean) Implements _CsLayouts.SaveLayoutAs
        End Sub

    End Class

End Namespace
