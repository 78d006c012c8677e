Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CControlsTree class of the product's COM library AxCsControlsTreeNet2K3 (the
' Designer Explorer's tree tool window), which is not in the repository: only the members that DesignerExplorer
' calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsControlsTreeNet2K3

    ''' <summary>
    ''' Dual interface whose member order sets its vtable slots, so the members must keep this order
    ''' for calls to reach the right COM methods. CControlsTree below shares this GUID.
    ''' </summary>
    <ComImport(), Guid("3C6E1A84-B29F-4D05-9E7A-51F8C0D3B26E"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CControlsTree
        Property ProjectItem() As EnvDTE.ProjectItem
        Sub Init(ByVal oDTE As EnvDTE.DTE, ByVal oAddIn As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings)
        Sub Create()
        Function WindowObject() As EnvDTE.Window
        Sub ShowWindow()
        Sub Shutdown()
        Sub Clear()
        Function HandleCommand(ByVal CommandName As String) As Boolean
        ''' <summary>
        ''' Takes a Short, the same type as CommandID in ExecuteCommandAsked, so an id the tree asks
        ''' for can be passed straight back here.
        ''' </summary>
        Sub ExecuteCommand(ByVal CommandID As Short)
        Sub SelectInTree(ByVal Key As String)
        Sub SaveState()
        Sub RestoreState()
        Sub AddComponent(ByVal AssemblyName As String, ByVal ClassName As String, ByVal ControlType As String, ByVal ParentKey As String, ByVal Key As String, ByVal NodeText As String, ByVal TabStop As Boolean, ByVal IsControl As Boolean, ByVal Component As Object)
    End Interface

    ' The tree's own commands, handed to DesignerExplorer to carry out (the source interface and its managed events; for
    ' Mono, which asks the object for the events interface when a handler is added, that one carries a new GUID).
    <ComImport(), Guid("5D2B8E71-4C09-4A3F-9E16-B7A0C3F28D54"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface __CControlsTree
        ''' <summary>
        ''' Dispatched by DispId 1, so this id has to match the one the COM source fires. Both
        ''' arguments are ByRef, so a handler can change them and the source sees the new values.
        ''' </summary>
        <DispId(1)> Sub ExecuteCommandAsked(ByRef CommandID As Short, ByRef ExtraArgs As String)
    End Interface

    ''' <summary>
    ''' Matches the source method's signature, ByRef parameters included, so handlers can be bound
    ''' to the event.
    ''' </summary>
    Public Delegate Sub __CControlsTree_ExecuteCommandAskedEventHandler(ByRef CommandID As Short, ByRef ExtraArgs As String)

    ''' <summary>
    ''' Managed-only event interface, not ComImport; the class implements its event and ties it to
    ''' the source interface named in ComSourceInterfaces.
    ''' </summary>
    <Guid("A8F43C17-2E6B-4D95-8B0A-61C7D2E9F3B6")> _
    Public Interface __CControlsTree_Event
        Event ExecuteCommandAsked As __CControlsTree_ExecuteCommandAskedEventHandler
    End Interface

    ''' <summary>
    ''' CoClass makes New CControlsTree create a CControlsTreeClass. Sharing the GUID with
    ''' _CControlsTree makes both names the same COM interface.
    ''' </summary>
    <ComImport(), Guid("3C6E1A84-B29F-4D05-9E7A-51F8C0D3B26E"), CoClass(GetType(CControlsTreeClass))> _
    Public Interface CControlsTree
        Inherits _CControlsTree, __CControlsTree_Event
    End Interface

    ''' <summary>
    ''' This GUID is the class id used for creation. ComSourceInterfaces names the event source by
    ''' string, and the runtime uses it when handlers are attached to ExecuteCommandAsked.
    ''' </summary>
    <ComImport(), Guid("E07B5D39-8A14-4F2C-B6D3-9C1A2F7E4085"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("AxCsControlsTreeNet2K3.__CControlsTree")> _
    Public Class CControlsTreeClass
        Implements _CControlsTree, CControlsTree, __CControlsTree_Event

        ''' <summary>
        ''' The accessors are empty because they are runtime-implemented: reads and writes go to the
        ''' COM object's property.
        ''' </summary>
        Public Overridable Property ProjectItem() As EnvDTE.ProjectItem Implements _CControlsTree.ProjectItem
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Get
            End Get
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Set(ByVal value As EnvDTE.ProjectItem)
            End Set
        End Property

        ''' <summary>
        ''' InternalCall with MethodCodeType.Runtime means the runtime supplies the body by
        ''' forwarding the call to the COM object, so the empty bodies here and below are not
        ''' placeholders.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal oDTE As EnvDTE.DTE, ByVal oAddIn As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings) Implements _CControlsTree.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Create() Implements _CControlsTree.Create
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function WindowObject() As EnvDTE.Window Implements _CControlsTree.WindowObject
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowWindow() Implements _CControlsTree.ShowWindow
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CControlsTree.Shutdown
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Clear() Implements _CControlsTree.Clear
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Function HandleCommand(ByVal CommandName As String) As Boolean Implements _CControlsTree.HandleCommand
        End Function

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ExecuteCommand(ByVal CommandID As Short) Implements _CControlsTree.ExecuteCommand
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SelectInTree(ByVal Key As String) Implements _CControlsTree.SelectInTree
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub SaveState() Implements _CControlsTree.SaveState
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub RestoreState() Implements _CControlsTree.RestoreState
        End Sub

        ''' <summary>
        ''' Arguments are marshalled in declaration order; Component, typed Object, is passed as a
        ''' VARIANT.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub AddComponent(ByVal AssemblyName As String, ByVal ClassName As String, ByVal ControlType As String, ByVal ParentKey As String, ByVal Key As String, ByVal NodeText As String, ByVal TabStop As Boolean, ByVal IsControl As Boolean, ByVal Component As Object) Implements _CControlsTree.AddComponent
        End Sub

        ''' <summary>
        ''' Custom event whose AddHandler and RemoveHandler are runtime-implemented: adding a
        ''' handler connects it to the COM object's event source, and removing it disconnects it.
        ''' RaiseEvent is runtime-implemented in the same way.
        ''' </summary>
        Public Custom Event ExecuteCommandAsked As __CControlsTree_ExecuteCommandAskedEventHandler Implements __CControlsTree_Event.ExecuteCommandAsked
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            AddHandler(ByVal value As __CControlsTree_ExecuteCommandAskedEventHandler)
            End AddHandler
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            RemoveHandler(ByVal value As __CControlsTree_ExecuteCommandAskedEventHandler)
            End RemoveHandler
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            RaiseEvent(ByRef CommandID As Short, ByRef ExtraArgs As String)
            End RaiseEvent
        End Event
    End Class

End Namespace
