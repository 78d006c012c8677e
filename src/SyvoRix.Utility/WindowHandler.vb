Imports System
Imports System.ComponentModel.Design
Imports EnvDTE
Imports GalbeVex2K3

''' <summary>
''' On Specifies the Editor Window Type, if the active window is a Editor(TextDocument($Code)) or a Designer(Form)
''' </summary>
Public Enum ActiveEditorWindowTypeEnum
    wtTextDocument = 0
    wtDesigner
    wtNone
End Enum
''' <summary>
'''  WindowHandler is a helper class. Provides methods to control the active window
''' </summary>
''' <remarks></remarks>
Public Class WindowHandler
''' <summary>
''' WithEvents: each new assignment in LookForLastEditorWindow moves the WindowActivated and
''' WindowClosing handlers to the new instance. Setting it to Nothing in Shutdown detaches them.
''' </summary>
Private WithEvents m_evtWindow As CWindowHandler           ' Window Event handler

Private m_wndActiveWindow As Window
Private m_wndLastEditor As Window      ' Last active editor window (vsWindowTypeDocument), NOT designer window
Private m_dteMain As DTE               ' IDE Object reference

'*****************************************************************************
'** Public interface
'*****************************************************************************

'** Initializes the handler ---------------------------------------------------
Public Sub Init(ByVal DteObject As DTE)
    ' Must run before any other member, because LookForLastEditorWindow and every later rescan
    ' use this reference.
    m_dteMain = DteObject
    Call LookForLastEditorWindow()
End Sub

'** Shuts the handler down ----------------------------------------------------
Public Sub Shutdown()
    ' Releases the window handler
    m_evtWindow = Nothing
End Sub

'** Returns the type of the last active editor window -------------------------
''' <summary>
''' Returns ActiveEditorWindowTypeEnum. wtDesigner if the active window is a Designer window, wtTextDocument if is a Editor window, wtNone if can't be determined.
''' </summary>
''' <returns>ActiveEditorWindowTypeEnum</returns>
''' <remarks>
'''  ActiveEditorWindowType.wtDesigner if the last active Window is a designer window.
''' </remarks>
Public Function ActiveEditorWindowType() As ActiveEditorWindowTypeEnum
    ' If no editor is tracked (none seen yet, or it closed), fall back to whatever window the
    ' IDE reports as active.
    If m_wndLastEditor Is Nothing Then
        Call LookForLastEditorWindow()
    End If
    If Not m_wndLastEditor Is Nothing Then
        ' The answer describes the last document window, not the window that has focus now. A
        ' tool window taking focus does not change it.
        If IsDesignerWindow(m_wndLastEditor) Then
            Return ActiveEditorWindowTypeEnum.wtDesigner
        Else
            Return ActiveEditorWindowTypeEnum.wtTextDocument
        End If
    Else
        Return ActiveEditorWindowTypeEnum.wtNone
    End If
End Function

'*****************************************************************************
'** Event sinks
'*****************************************************************************

'** Window activated event-----------------------------------------------------
Private Sub m_evtWindow_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_evtWindow.WindowActivated
    ' A window just become active
    ' If is an editor, registers it as last editor window
    If GotFocus.Type = vsWindowType.vsWindowTypeDocument Then
        ' Only document windows count as editors. The editor and active-window references move
        ' together here.
        m_wndLastEditor = GotFocus
        m_wndActiveWindow = GotFocus
    Else
        ' A non-document window becomes active only when it hosts a designer, so tool windows
        ' never replace the tracked active window.
        If IsDesignerWindow(GotFocus) Then
            m_wndActiveWindow = GotFocus
        End If
    End If
End Sub

'** Window closing event ------------------------------------------------------
Private Sub m_evtWindow_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_evtWindow.WindowClosing
    ' Check if the window is the last editor window
    If Window.Type = vsWindowType.vsWindowTypeDocument AndAlso m_wndLastEditor Is Window Then
        ' This window is closing, we don't have a last active editor window
        m_wndLastEditor = Nothing
    End If
    ' Drop the reference so a closed window is never returned. The next query rescans.
    If m_wndActiveWindow Is Window Then
        m_wndActiveWindow = Nothing
    End If
End Sub

'*****************************************************************************
'** Private code
'*****************************************************************************

'** Try to find an active text editor window ----------------------------------
Private Sub LookForLastEditorWindow()
    ' Every rescan builds a fresh event handler, which replaces the previous one as the event
    ' source.
    m_evtWindow = New CWindowHandler
    m_evtWindow.Init(m_dteMain)				            ' Initializes handler
    Dim wndX As Window
    ' Reading ActiveWindow can throw. That is treated as no window.
    Try
        wndX = m_dteMain.ActiveWindow
    Catch ex As Exception
        wndX = Nothing
    End Try
    If Not wndX Is Nothing Then
        ' Registers active editor window
        If wndX.Type = vsWindowType.vsWindowTypeDocument Then
            ' A designer window of another type is still recorded as the active window below,
            ' but never as the last editor.
            m_wndLastEditor = wndX
        End If
        ' Register active window
        m_wndActiveWindow = wndX
    End If
End Sub

'** Checks if a window is a designer one -------------------------------------
Private Function IsDesignerWindow(ByVal wndX As Window) As Boolean
    Dim idsnX As IDesignerHost
    Try
        ' Window.Object is an IDesignerHost only for designers. For other windows the
        ' conversion throws, idsnX stays Nothing and the result is False.
        idsnX = wndX.Object
    Catch ex As Exception
    End Try
    IsDesignerWindow = Not (idsnX Is Nothing)
End Function

#Region "Active widow"

Public ReadOnly Property ActiveWindow() As Window
    Get
        If m_wndActiveWindow Is Nothing Then
            Call LookForLastEditorWindow()
        End If
        Return m_wndActiveWindow
    End Get
End Property
''' <summary>
''' Check to see if the active window is a Designer window
''' </summary>
''' <returns>True if active window is a designer window</returns>
''' <remarks></remarks>
Public Function IsActiveWindowADesignerWindow() As Boolean
    Dim oDesigner As IDesignerHost = Nothing

    If (m_wndActiveWindow Is Nothing) Then
        ' If the rescan still finds nothing, reading Object on Nothing throws below and the
        ' result is False.
        LookForLastEditorWindow()
    End If

    Try
        oDesigner = CType(m_wndActiveWindow.Object, IDesignerHost)
    Catch
        oDesigner = Nothing
    End Try

    Return (oDesigner IsNot Nothing)
End Function

#End Region

End Class ' End of class
