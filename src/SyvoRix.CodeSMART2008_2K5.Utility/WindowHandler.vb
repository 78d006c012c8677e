' Tracks the IDE's active document window and the last editor window, so callers can tell whether
' they are in a code editor or a designer. Init stores the DTE object and must run first, because
' every lookup goes through it. The WindowActivated and WindowClosing handlers then keep both
' window fields current. Any query that finds a field empty calls LookForLastEditorWindow, which
' rebuilds the event source and rereads DTE.ActiveWindow. A window counts as a designer when its
' Object converts to IDesignerHost.
Imports System.ComponentModel.Design
Imports EnvDTE

Public Enum ActiveEditorWindowTypeEnum
    wtTextDocument = 0
    wtDesigner = 1
    wtNone = 2
End Enum

Public Class WindowHandler
    ''' <summary>
    ''' Either field can become Nothing when its window closes; the readers refill it on demand.
    ''' </summary>
    Private m_wndActiveWindow, m_wndLastEditor As EnvDTE.Window
    Private WithEvents m_evtWindow As PelvoRio.CWindowHandler
    Private m_dteMain As DTE

    Public Sub Init(ByVal DteObject As DTE)
        m_dteMain = DteObject
        LookForLastEditorWindow()
    End Sub

    Public Sub Shutdown()
        ' Setting the WithEvents field to Nothing detaches both event handlers.
        m_evtWindow = Nothing
    End Sub

    Public Function ActiveEditorWindowType() As ActiveEditorWindowTypeEnum
        If m_wndLastEditor Is Nothing Then LookForLastEditorWindow()
        If Not m_wndLastEditor Is Nothing Then
            If IsDesignerWindow(m_wndLastEditor) Then
                ActiveEditorWindowType = ActiveEditorWindowTypeEnum.wtDesigner
            Else
                ActiveEditorWindowType = ActiveEditorWindowTypeEnum.wtTextDocument
            End If
        Else
            ActiveEditorWindowType = ActiveEditorWindowTypeEnum.wtNone
        End If
    End Function

    Private Sub m_evtWindow_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_evtWindow.WindowActivated
        If GotFocus.Type = vsWindowType.vsWindowTypeDocument Then
            m_wndActiveWindow = GotFocus
            ' Designer windows update the active window but not the last editor, so a code window
            ' stays remembered while a designer has focus.
            If Not IsDesignerWindow(GotFocus) Then m_wndLastEditor = GotFocus
        End If
    End Sub

    Private Sub m_evtWindow_WindowClosing(ByVal Window As Window) Handles m_evtWindow.WindowClosing
        ' Dropping references to a closing window makes later queries ask DTE again instead of
        ' returning a dead window.
        If m_wndLastEditor Is Window Then m_wndLastEditor = Nothing
        If m_wndActiveWindow Is Window Then m_wndActiveWindow = Nothing
    End Sub

    Private Sub LookForLastEditorWindow()
        Dim WndX As Window
        ' Each call builds and initializes a fresh event source, replacing the one held in the
        ' WithEvents field.
        m_evtWindow = New PelvoRio.CWindowHandler
        m_evtWindow.Init(m_dteMain)
        Try
            WndX = m_dteMain.ActiveWindow()
        Catch
            WndX = Nothing
        End Try
        If Not WndX Is Nothing Then
            ' Unlike WindowActivated, this accepts any document window, designer included, which
            ' is how ActiveEditorWindowType can report wtDesigner.
            If WndX.Type = vsWindowType.vsWindowTypeDocument Then m_wndLastEditor = WndX
            m_wndActiveWindow = WndX
        End If
    End Sub

    Public Function LastActiveCodeWindow() As Window
        Dim WndX As Window
        Try
            ' With no active document the call throws, and the previously remembered editor is
            ' returned instead.
            WndX = m_dteMain.ActiveDocument.ActiveWindow()
            If WndX.Type = vsWindowType.vsWindowTypeDocument Then m_wndLastEditor = WndX
        Catch
        End Try
        LastActiveCodeWindow = m_wndLastEditor
    End Function

    Private Function IsDesignerWindow(ByVal wndX As Window) As Boolean
        Dim objDesignerHost As IDesignerHost
        objDesignerHost = Nothing
        Try
            ' A window whose Object is not a designer host fails the conversion, leaving Nothing
            ' and thus False.
            objDesignerHost = wndX.Object
        Catch
            'no way to see if its a designer window
        End Try
        IsDesignerWindow = Not objDesignerHost Is Nothing
    End Function

    Public ReadOnly Property ActiveWindow() As Window
        Get
            If m_wndActiveWindow Is Nothing Then LookForLastEditorWindow()
            ActiveWindow = m_wndActiveWindow
        End Get
    End Property

    Public Function IsActiveWindowADesignerWindow() As Boolean
        Dim objDesignerHost As IDesignerHost
        If m_wndActiveWindow Is Nothing Then LookForLastEditorWindow()
        Try
            ' If the lookup still finds no active window, this access throws and the result is
            ' False.
            objDesignerHost = m_wndActiveWindow.Object
        Catch
            objDesignerHost = Nothing
        End Try
        IsActiveWindowADesignerWindow = Not objDesignerHost Is Nothing
    End Function

End Class 'WindowHandler
