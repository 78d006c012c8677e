Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the product's COM library AxCsDummyWndNet2K5 (the connector's window handler), which is not in the repository: only the
' member that the connector (022) calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsDummyWndNet2K5

    <ComImport(), Guid("D566657C-4153-4B4C-9C61-050358AF31D4"), TypeLibType(TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _Creator
        Sub GoForIt(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn)
    End Interface

    <ComImport(), Guid("29FB02B3-D899-4690-8C30-A5A4E3D25D13"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class Creator
        Implements _Creator

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub GoForIt(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn) Implements _Creator.GoForIt
        End Sub

    End Class

End Namespace
