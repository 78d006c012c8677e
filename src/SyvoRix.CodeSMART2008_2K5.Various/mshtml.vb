Imports System.Runtime.InteropServices

' Interop declaration of the HTML document interface of Internet Explorer's MSHTML library, which no served
' package holds: DesignerHelper only casts the HTML designer's document to it, so it has no members here.
Namespace Global.mshtml
    <ComImport(), Guid("332C4425-26CB-11D0-B483-00C04FD90119"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface IHTMLDocument2
    End Interface
End Namespace
