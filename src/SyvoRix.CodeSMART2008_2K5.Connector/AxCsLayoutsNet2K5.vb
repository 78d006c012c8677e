Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsLayoutsNet2K5 (the window layouts that the add-in writes), which is not in the repository: only the
' members that the connector calls. The files name no IIDs, CLSIDs or enum values, so the GUIDs and numbers are new.
Namespace Global.AxCsLayoutsNet2K5

    Public Enum LayoutType
        ilNewWindowFixedCodeWindows = 0
        ilNewWindowFixedCodeWindows_TT = 1
        ilNewWindowFixedCodeWindows_TT_Bk = 2
        ilNewWindowFixedCodeWindows_Designer = 3
        ilNewWindowFixedCodeWindows_CodeAnalyzer = 4
        ilNewWindowFixedCodeWindowsWithSTExtWin = 5
        ilNewWindowFixedCodeWindowsWithSTExtWin_TT = 6
        ilNewWindowExpandableCodeWindows = 7
        ilNewWindowExpandableCodeWindows_TT = 8
        ilNewWindowExpandableCodeWindows_TT_Bk = 9
        ilNewWinWithExtendedToolwindows = 10
        ilNewWindowBmkMain0 = 11
        ilNewWindowBmkMain1 = 12
        ilNewWindowBmkCdsn0 = 13
        ilNewWindowBmkCdsn1 = 14
        ilNewWindowXmlMain0 = 15
        ilNewWindowXmlMain1 = 16
    End Enum

    <ComImport(), Guid("45948C8F-B7F3-4431-97F0-A9668320103E"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CsLayouts
        Sub SaveLayoutAs(ByVal Layout As LayoutType, ByVal FileName As String, ByVal Overwrite As Boolean)
    End Interface

    <ComImport(), Guid("45948C8F-B7F3-4431-97F0-A9668320103E"), CoClass(GetType(CsLayoutsClass))> _
    Public Interface CsLayouts
        Inherits _CsLayouts
    End Interface

    <ComImport(), Guid("45DC265D-4EBE-489F-9250-96F08A71E773"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CsLayoutsClass
        Implements _CsLayouts, CsLayouts

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SaveLayoutAs(ByVal Layout As LayoutType, ByVal FileName As String, ByVal Overwrite As Boolean) Implements _CsLayouts.SaveLayoutAs
        End Sub

    End Class

End Namespace
