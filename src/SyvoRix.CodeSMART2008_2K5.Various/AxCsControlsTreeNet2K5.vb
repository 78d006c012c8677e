Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CControlsTree class of the product's COM library AxCsControlsTreeNet2K5 (the Designer Explorer's tree tool window), which is not in the
' repository: only the members that DesignerExplorer calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.AxCsControlsTreeNet2K5

    ' The command numbers that DesignerExplorer and the tree exchange (ExecuteCommand, ExecuteCommandAsked); the
    ' values of the commands that the part's ECommandID also names are ECommandID's, the rest are new.
    Public Enum CmdSIDs As Short
        ''' <summary>
        ''' Values are Short because ExecuteCommand takes a Short and ExecuteCommandAsked passes one
        ''' back ByRef. The numbering has gaps (8, 10 to 13, 17, 19, 20), and a Short with no named
        ''' member still converts to this type without error, so a received CommandID can hold a
        ''' value not listed here.
        ''' </summary>
        CmdSID_GoToComponent = 1
        CmdSID_ShowProperties = 2
        CmdSID_ChangeNameAndText = 3
        CmdSID_Refresh = 4
        CmdSID_BringToFront = 5
        CmdSID_SendToBack = 6
        CmdSID_Delete = 7
        CmdSID_SelectComponent = 9
        CmdSID_SortAlphabetically = 14
        CmdSID_SortByTabOrder = 15
        CmdSID_SortByWeight = 16
        CmdSID_ShowPopup = 18
        CmdSID_Reload = 21
        CmdSID_SortsMenu = 22
        CmdSID_LockControls = 23
        CmdSID_UnlockControls = 24
    End Enum

    ''' <summary>
    ''' With ComImport, each member maps to the COM vtable slot given by its declaration position.
    ''' Members here must keep their order, since adding, removing or reordering one shifts every
    ''' later call onto a different COM method. The Guid equals the one on CControlsTree, so both
    ''' declarations stand for one COM interface.
    ''' </summary>
    <ComImport(), Guid("281D4C9E-3007-4E61-B89A-F4BBB386EE91"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CControlsTree
        Property ProjectItem() As EnvDTE.ProjectItem
        ''' <summary>
        ''' The parameter list, types included, must match CControlsTreeClass.Init exactly, because
        ''' that member implements this one and both are marshalled to the same COM method.
        ''' </summary>
        Sub Init(ByVal oDTE As EnvDTE.DTE, ByVal oAddIn As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings)
        Sub Create()
        Function WindowObject() As EnvDTE.Window
        Sub ShowWindow()
        Sub Shutdown()
        Sub Clear()
        ''' <summary>
        ''' HandleCommand takes a command by name, while ExecuteCommand below takes a CmdSIDs number
        ''' passed as a plain Short, so callers convert the enum themselves.
        ''' </summary>
        Function HandleCommand(ByVal CommandName As String) As Boolean
        Sub ExecuteCommand(ByVal CommandID As Short)
        Sub SelectInTree(ByVal Key As String)
        Sub SaveState()
        Sub RestoreState()
        ''' <summary>
        ''' Arguments cross COM by position, so swapping two neighbouring String arguments at a call
        ''' site still compiles and delivers them to the wrong parameters.
        ''' </summary>
        Sub AddComponent(ByVal AssemblyName As String, ByVal ClassName As String, ByVal ControlType As String, ByVal ParentKey As String, ByVal Key As String, ByVal NodeText As String, ByVal TabStop As Boolean, ByVal IsControl As Boolean, ByVal Component As Object)
    End Interface

    ' The tree's own commands, handed to DesignerExplorer to carry out (the source interface and its managed events; for
    ' Mono, which asks the object for the events interface when a handler is added, that one carries a new GUID).
    <ComImport(), Guid("633654B8-7DC2-4F28-AAC5-EFD3A2210CD1"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface __CControlsTree
        ''' <summary>
        ''' On this IDispatch source interface the COM object fires the event by dispatch ID, so
        ''' DispId(1), not the method name, ties an incoming call to ExecuteCommandAsked. Both
        ''' parameters are ByRef, so values a handler writes back travel to the caller.
        ''' </summary>
        <DispId(1)> Sub ExecuteCommandAsked(ByRef CommandID As Short, ByRef ExtraArgs As String)
    End Interface

    ''' <summary>
    ''' Mirrors ExecuteCommandAsked parameter for parameter, ByRef included, so a handler declared
    ''' with ByVal parameters does not match this delegate.
    ''' </summary>
    Public Delegate Sub __CControlsTree_ExecuteCommandAskedEventHandler(ByRef CommandID As Short, ByRef ExtraArgs As String)

    <Guid("661AEED7-7E1C-4D97-9230-782CE302E9A3")> _
    Public Interface __CControlsTree_Event
        ''' <summary>
        ''' CControlsTree inherits this interface, so code holding a CControlsTree can attach
        ''' handlers to ExecuteCommandAsked directly.
        ''' </summary>
        Event ExecuteCommandAsked As __CControlsTree_ExecuteCommandAskedEventHandler
    End Interface

    ''' <summary>
    ''' CoClass makes New CControlsTree construct a CControlsTreeClass, which creates the COM object
    ''' named by that class's Guid and hands it back typed as this interface.
    ''' </summary>
    <ComImport(), Guid("281D4C9E-3007-4E61-B89A-F4BBB386EE91"), CoClass(GetType(CControlsTreeClass))> _
    Public Interface CControlsTree
        Inherits _CControlsTree, __CControlsTree_Event
    End Interface

    ''' <summary>
    ''' ClassInterfaceType.None stops the runtime from generating a class interface, so the object
    ''' is reached only through the interfaces it implements. ComSourceInterfaces names the event
    ''' source interface by string, and renaming that interface or its namespace without updating
    ''' the string breaks event hookup.
    ''' </summary>
    <ComImport(), Guid("9F2FA644-3A8A-461B-8621-4BD14AE98D98"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("AxCsControlsTreeNet2K5.__CControlsTree")> _
    Public Class CControlsTreeClass
        Implements _CControlsTree, CControlsTree, __CControlsTree_Event

        ''' <summary>
        ''' Every member below carries InternalCall with MethodCodeType.Runtime, so its empty body
        ''' never runs, and the runtime supplies the code that forwards each call to the COM object.
        ''' </summary>
        Public Overridable Property ProjectItem() As EnvDTE.ProjectItem Implements _CControlsTree.ProjectItem
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Get
            End Get
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Set(ByVal value As EnvDTE.ProjectItem)
            End Set
        End Property

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal oDTE As EnvDTE.DTE, ByVal oAddIn As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings) Implements _CControlsTree.Init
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

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub AddComponent(ByVal AssemblyName As String, ByVal ClassName As String, ByVal ControlType As String, ByVal ParentKey As String, ByVal Key As String, ByVal NodeText As String, ByVal TabStop As Boolean, ByVal IsControl As Boolean, ByVal Component As Object) Implements _CControlsTree.AddComponent
        End Sub
        ''' <summary>
        ''' The accessors are runtime-supplied too. Adding a handler connects a sink for
        ''' __CControlsTree to the COM object, and that sink turns each ExecuteCommandAsked call
        ''' from the tree into a call on the attached delegates.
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
