' Tracks the active IDE document window and the last text editor window, so callers can tell
' whether the user is in a designer or a code editor. Init stores the DTE object and calls
' LookForLastEditorWindow, which hooks the WindowActivated and WindowClosing handlers to a new
' EvveTia.CWindowHandlerClass and seeds both fields from the current active window. The handlers
' then keep both fields current. Any lookup that finds a field empty reruns
' LookForLastEditorWindow, and each rerun creates and hooks a fresh event source. Shutdown
' releases the event source.
Imports System
Imports System.ComponentModel.Design

Public Class WindowHandler

    Private m_wndActiveWindow As EnvDTE.Window
    Private m_wndLastEditor As EnvDTE.Window
    Private WithEvents m_evtWindow As EvveTia.CWindowHandler
    Private m_dteMain As EnvDTE80.DTE2

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub Init(ByVal DteObject As EnvDTE80.DTE2)
        m_dteMain = DteObject
        LookForLastEditorWindow()
    End Sub

    Public Sub Shutdown()
        m_evtWindow = Nothing
    End Sub

    Public Function ActiveEditorWindowType() As ActiveEditorWindowTypeEnum
        If m_wndLastEditor Is Nothing Then
            LookForLastEditorWindow()
        End If
        If Not m_wndLastEditor Is Nothing Then
            If IsDesignerWindow(m_wndLastEditor) Then
                Return ActiveEditorWindowTypeEnum.wtDesigner
            Else
                Return ActiveEditorWindowTypeEnum.wtTextDocument
            End If
        End If
        Return ActiveEditorWindowTypeEnum.wtNone
    End Function

    Private Sub m_evtWindow_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_evtWindow.WindowActivated
        ' Only document windows are tracked; a designer document updates the active window but
        ' never replaces the last editor.
        If GotFocus.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
            m_wndActiveWindow = GotFocus
            If Not IsDesignerWindow(GotFocus) Then
                m_wndLastEditor = GotFocus
            End If
        End If
    End Sub

    Private Sub m_evtWindow_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_evtWindow.WindowClosing
        ' The comparison is by reference, so a closing window clears only the field that holds
        ' that exact window object.
        If m_wndLastEditor Is Window Then
            m_wndLastEditor = Nothing
        End If
        If m_wndActiveWindow Is Window Then
            m_wndActiveWindow = Nothing
        End If
    End Sub

    Private Sub LookForLastEditorWindow()
        m_evtWindow = New EvveTia.CWindowHandlerClass
        m_evtWindow.Init(m_dteMain)

        Dim ActiveWnd As EnvDTE.Window
        Try
            ActiveWnd = m_dteMain.ActiveWindow
        Catch
            ActiveWnd = Nothing
        End Try
        If Not ActiveWnd Is Nothing Then
            ' Unlike WindowActivated, this seeding checks only the window type, so a designer
            ' document can become the last editor here.
            If ActiveWnd.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                m_wndLastEditor = ActiveWnd
            End If
            m_wndActiveWindow = ActiveWnd

        End If

    End Sub

    Public Function LastActiveCodeWindow() As EnvDTE.Window
        Try
            ' With no active document the exception is swallowed and the previously remembered
            ' editor is returned.
            Dim ActiveWnd As EnvDTE.Window = m_dteMain.ActiveDocument.ActiveWindow
            If ActiveWnd.Type = EnvDTE.vsWindowType.vsWindowTypeDocument Then
                m_wndLastEditor = ActiveWnd
            End If
        Catch
        End Try
        Return (m_wndLastEditor)
    End Function

    Private Function IsDesignerWindow(ByVal wndX As EnvDTE.Window) As Boolean
        Dim DesignerHost As IDesignerHost = Nothing
        Try
            DesignerHost = CType(wndX.Object, IDesignerHost)
        Catch
        End Try
        Return ((DesignerHost IsNot Nothing))
    End Function

    Public ReadOnly Property ActiveWindow() As EnvDTE.Window
        Get
            If m_wndActiveWindow Is Nothing Then LookForLastEditorWindow()
            Return (m_wndActiveWindow)
        End Get
    End Property

    Public Function IsActiveWindowADesignerWindow() As Boolean
        If m_wndActiveWindow Is Nothing Then
            LookForLastEditorWindow()
        End If
        Dim DesignerHost As IDesignerHost
        Try
            DesignerHost = CType(m_wndActiveWindow.Object, IDesignerHost)
        Catch
            DesignerHost = Nothing
        End Try
        Return (DesignerHost IsNot Nothing)
    End Function

End Class
