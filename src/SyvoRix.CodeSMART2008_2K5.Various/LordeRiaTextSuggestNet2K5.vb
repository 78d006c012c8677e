Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Interop declaration of the CAutoText class of the product's COM library LordeRiaTextSuggestNet2K5 (the AutoText tip window), which is not in the
' repository: only the members that SubsystemAutoText.AutoText calls. The files name no IIDs or CLSIDs, so the GUIDs are new.
Namespace Global.LordeRiaTextSuggestNet2K5

    ''' <summary>
    ''' Declaration order of these members fixes their slots in the dual interface, so members must
    ''' not be reordered, and new ones must not be inserted between existing ones.
    ''' </summary>
    <ComImport(), Guid("9EA9B150-AB50-4473-BF7C-7319107A8CE8"), _
     TypeLibType(TypeLibTypeFlags.FHidden Or TypeLibTypeFlags.FDual Or TypeLibTypeFlags.FNonExtensible Or TypeLibTypeFlags.FDispatchable)> _
    Public Interface _CAutoText
        Sub Init(ByVal DTEObject As EnvDTE.DTE)
        Sub Shutdown()
        Sub ShowTipWindow(ByVal TipText As String, ByVal LastWord As String, ByVal CodeWindowHandle As Integer)
        Sub HideTipWindow()
        ''' <summary>
        ''' lplRetVal and msghkHwnd are ByRef, so the component can write values back into the
        ''' caller's variables when the call returns.
        ''' </summary>
        Sub CodeWindowMessageEx(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer, ByRef msghkHwnd As Integer)
        ''' <summary>
        ''' There is no setter, so callers can read this value but not assign it through the
        ''' interface.
        ''' </summary>
        ReadOnly Property Visible() As Boolean
    End Interface

    ''' <summary>
    ''' Dispatch-only source interface. Events arrive as IDispatch calls matched by the DispIds
    ''' below, not by member name or order.
    ''' </summary>
    <ComImport(), Guid("4F8DFB8F-2BC2-48B5-90E5-B6F2F4369DC9"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
    Public Interface __CAutoText
        ''' <summary>
        ''' DispId 1 routes to the HideHighlighting event. The method has no parameters, matching
        ''' the parameterless delegate.
        ''' </summary>
        <DispId(1)> Sub HideHighlighting()
        <DispId(2)> Sub ShowAutoTextManager()
    End Interface

    ''' <summary>
    ''' Each delegate's signature has to match its source method, here no parameters and no return
    ''' value, or a handler cannot be bound to the event.
    ''' </summary>
    Public Delegate Sub __CAutoText_HideHighlightingEventHandler()
    Public Delegate Sub __CAutoText_ShowAutoTextManagerEventHandler()

    ' The managed events of __CAutoText, which the component's object (here its stand-in) raises; for Mono, which asks
    ' the object for this interface when a handler is added, it carries a new GUID.
    <Guid("61C4B7D2-CBA6-4ADC-9473-315329FD0912")> _
    Public Interface __CAutoText_Event
        ''' <summary>
        ''' Adding a handler through a CAutoText reference reaches the custom AddHandler of
        ''' CAutoTextClass.
        ''' </summary>
        Event HideHighlighting As __CAutoText_HideHighlightingEventHandler
        Event ShowAutoTextManager As __CAutoText_ShowAutoTextManagerEventHandler
    End Interface

    ''' <summary>
    ''' Shares its GUID with _CAutoText, so a cast to CAutoText asks the object for that same
    ''' interface. The CoClass attribute lets New CAutoText() create a CAutoTextClass.
    ''' </summary>
    <ComImport(), Guid("9EA9B150-AB50-4473-BF7C-7319107A8CE8"), CoClass(GetType(CAutoTextClass))> _
    Public Interface CAutoText
        Inherits _CAutoText, __CAutoText_Event
    End Interface

    ''' <summary>
    ''' The ComSourceInterfaces string must keep matching the namespace-qualified name of
    ''' __CAutoText, or the events cannot be connected. FCanCreate marks the class as creatable.
    ''' </summary>
    <ComImport(), Guid("BF44A02E-5231-4BF4-8148-7556B043CB8B"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComSourceInterfaces("LordeRiaTextSuggestNet2K5.__CAutoText")> _
    Public Class CAutoTextClass
        Implements _CAutoText, CAutoText, __CAutoText_Event

        ''' <summary>
        ''' The body is empty because InternalCall with MethodCodeType.Runtime makes the runtime
        ''' supply the implementation, forwarding the call to the COM object. The same holds for
        ''' every member below.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Init(ByVal DTEObject As EnvDTE.DTE) Implements _CAutoText.Init
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub Shutdown() Implements _CAutoText.Shutdown
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub ShowTipWindow(ByVal TipText As String, ByVal LastWord As String, ByVal CodeWindowHandle As Integer) Implements _CAutoText.ShowTipWindow
        End Sub

        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub HideTipWindow() Implements _CAutoText.HideTipWindow
        End Sub

        ''' <summary>
        ''' The parameter list, including both ByRef values, has to stay identical to
        ''' _CAutoText.CodeWindowMessageEx for the Implements clause to bind.
        ''' </summary>
        <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
        Public Overridable Sub CodeWindowMessageEx(ByVal MsgVal As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef lplRetVal As Integer, ByRef msghkHwnd As Integer) Implements _CAutoText.CodeWindowMessageEx
        End Sub

        ''' <summary>
        ''' The attribute sits on the Get accessor rather than the property, because the accessor is
        ''' the method that actually runs.
        ''' </summary>
        Public Overridable ReadOnly Property Visible() As Boolean Implements _CAutoText.Visible
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            Get
            End Get
        End Property

        ''' <summary>
        ''' AddHandler, RemoveHandler and RaiseEvent are all runtime-supplied. Subscribing therefore
        ''' connects to the COM event source rather than to a managed delegate list.
        ''' </summary>
        Public Custom Event HideHighlighting As __CAutoText_HideHighlightingEventHandler Implements __CAutoText_Event.HideHighlighting
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            AddHandler(ByVal value As __CAutoText_HideHighlightingEventHandler)
            End AddHandler
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            RemoveHandler(ByVal value As __CAutoText_HideHighlightingEventHandler)
            End RemoveHandler
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            RaiseEvent()
            End RaiseEvent
        End Event
        Public Custom Event ShowAutoTextManager As __CAutoText_ShowAutoTextManagerEventHandler Implements __CAutoText_Event.ShowAutoTextManager
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            AddHandler(ByVal value As __CAutoText_ShowAutoTextManagerEventHandler)
            End AddHandler
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            RemoveHandler(ByVal value As __CAutoText_ShowAutoTextManagerEventHandler)
            End RemoveHandler
            <MethodImpl(MethodImplOptions.InternalCall, MethodCodeType:=MethodCodeType.Runtime)> _
            RaiseEvent()
            End RaiseEvent
        End Event
    End Class

End Namespace
