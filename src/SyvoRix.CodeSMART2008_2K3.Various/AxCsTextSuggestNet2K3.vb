Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CTextSuggest class of the product's COM library AxCsTextSuggestNet2K3 (the text
' suggestion popup), which is not in the repository: only the members that SubsystemTextSuggest calls. The
' files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsTextSuggestNet2K3

    ''' <summary>
    ''' Dual interface whose member order fixes its vtable slots; CTextSuggest below carries the
    ''' same GUID.
    ''' </summary>
    <ComImport(), Guid("9E4D2B17-5A80-4C3F-8D61-B07C2E5F1A93"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CTextSuggest
        ''' <summary>
        ''' Init differs from the other tools' Init by a fifth argument, a DAO database object.
        ''' </summary>
        Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal PersDBObject As DAO.Database)
        Sub ShowManager()
        ''' <summary>
        ''' KeyCode and Shift are ByRef, so the COM side can change them and the caller sees the new
        ''' values. The two auto-text strings go one way only.
        ''' </summary>
        Sub ProcessKey(ByRef KeyCode As Short, ByRef Shift As Short, ByVal AutoTextAlias As String, ByVal AutoTextBody As String)
        ReadOnly Property Visible() As Boolean
        Sub Hide()
        ''' <summary>
        ''' lplRetVal and msghkHwnd are ByRef, so the values the COM side writes to them are copied
        ''' back to the caller after the call.
        ''' </summary>
        Sub CodeWindowMessageEx(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer, ByRef msghkHwnd As Integer)
        Sub Shutdown()
    End Interface

    ''' <summary>
    ''' CoClass makes New CTextSuggest create a CTextSuggestClass.
    ''' </summary>
    <ComImport(), Guid("9E4D2B17-5A80-4C3F-8D61-B07C2E5F1A93"), CoClass(GetType(CTextSuggestClass))> _
    Public Interface CTextSuggest
        Inherits _CTextSuggest
    End Interface

    ''' <summary>
    ''' The class GUID is the id used for creation; ClassInterfaceType.None leaves _CTextSuggest as
    ''' the interface calls go through.
    ''' </summary>
    <ComImport(), Guid("6F3A8C05-D1E2-47B9-A0C4-85E9B7D21F6C"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)> _
    Public Class CTextSuggestClass
        Implements _CTextSuggest, CTextSuggest

        ''' <summary>
        ''' Runtime-implemented like every member here: the runtime forwards the call to the COM
        ''' object, so the empty bodies are expected.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn, ByVal AppSettings_HKCU As SolvaRen.CAppSettings, ByVal AppSettings_HKLM As SolvaRen.CAppSettings, ByVal PersDBObject As DAO.Database) Implements _CTextSuggest.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowManager() Implements _CTextSuggest.ShowManager
        End Sub

        ''' <summary>
        ''' ByRef here must match the interface, so the values written by the COM side reach the
        ''' caller.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ProcessKey(ByRef KeyCode As Short, ByRef Shift As Short, ByVal AutoTextAlias As String, ByVal AutoTextBody As String) Implements _CTextSuggest.ProcessKey
        End Sub

        ''' <summary>
        ''' Read from the COM object on each access. There is no setter; Hide is the member here
        ''' that changes visibility.
        ''' </summary>
        Public Overridable ReadOnly Property Visible() As Boolean Implements _CTextSuggest.Visible
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Get
            End Get
        End Property

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Hide() Implements _CTextSuggest.Hide
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CodeWindowMessageEx(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer, ByRef msghkHwnd As Integer) Implements _CTextSuggest.CodeWindowMessageEx
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CTextSuggest.Shutdown
        End Sub
    End Class

End Namespace
