' Settings pane that reports help text through ShowHint and forwards Customize button clicks as
' ShowCAOptions. Focus on the button raises its hint at once. Mouse movement goes through
' SetDelayedHint, which restarts a 500 ms timer so a hint is raised only after the pointer settles
' on one target. Movement over the pane itself queues an empty hint, which the timer turns into
' the default prompt.
Option Explicit On
Imports System.Timers

Partial Friend Class ctlPane_CA_Settings
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    Private sHintbtnCustomize As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnCustomize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCUstomize.Click
        RaiseEvent ShowCAOptions()
    End Sub

    Private Sub btnCustomize_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCUstomize.Enter
        RaiseEvent ShowHint(sHintbtnCustomize)
    End Sub

    Private Sub btnCustomize_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCUstomize.GotFocus
        RaiseEvent ShowHint("Check this button in order to customize the Code Analyzer features.")
    End Sub

    Private Sub SetHintVariables()
        sHintbtnCustomize = "Check this button in order to customize the Code Analyzer features."
    End Sub

    Private Sub btnCustomize_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCUstomize.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCustomize)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated MouseMove events at the same coordinates with the same hint are dropped; the pair
        ' -1, -1 always passes.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' In VB, "" = Nothing is True, so the Is Nothing test is what lets the first empty hint,
        ' sent from Load, start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Raises Elapsed on this control's thread, so ShowHint handlers can update the UI.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the countdown, so each new target delays its hint by a full
            ' 500 ms.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()

        ' An empty hint means the pointer is over the pane rather than the button, so the default
        ' prompt is shown instead.
        if  sDelayedHint.Length > 0 then
            RaiseEvent ShowHint(sDelayedHint)
            exit sub
        end If

        RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End Sub

    ''' <summary>
    ''' The static last coordinates are shared by button and pane moves, and (-1,-1) passes without
    ''' being recorded. Example: (10,5) followed by (10,5) again returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf iLastX = X And iLastY = Y Then
            ShowDescription = False
        Else
            iLastX = X
            iLastY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' The button hint must be set before any MouseMove reads it, and the -1 call queues the
        ' default prompt.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Public Event ShowHint(ByVal HintMsg As String)
    Public Event ShowCAOptions()

End Class
