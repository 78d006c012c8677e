' Shows a button that opens the Designer Analyzer options and reports explanatory text to the host
' through the ShowHint event. Mouse moves over the button or the pane go through SetDelayedHint,
' which stores the pending hint and restarts a 500 ms timer. When the timer fires, the stored hint
' is raised, or a default prompt if it is empty. Focus on the button raises its hint at once,
' without the delay.
Imports System.Timers
Imports SyvoRix.CodeSMART2008_2K3.Globals

Friend Class ctlPane_DA_Settings
    Inherits System.Windows.Forms.UserControl

    'CodeSMART/W Code (start)

    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub btnCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCUstomize.Click
        Dim oDA As LorleRel.CDesignerAnalyzer
        Try
            oDA = New LorleRel.CDesignerAnalyzer
            ' The analyzer gets the global environment, add-in, both settings stores, workspace
            ' and team database before its options dialog opens.
            oDA.InitForOption(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam)
            oDA.CallDesignerAnalyzerOptions()
        Catch ex As Exception
            ' Any failure while creating, initialising or showing the options is reported to the
            ' user instead of leaving the click handler.
            Utils.ExceptionMessage("Exception while configuring 'Designer Analyzer'.", ex)
        Finally
            oDA = Nothing
        End Try
    End Sub

    Private Sub btnCustomize_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCUstomize.Enter
        RaiseEvent ShowHint(sHintbtnCustomize)
    End Sub

    Private Sub btnCustomize_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCUstomize.GotFocus
        RaiseEvent ShowHint("Check this button in order to customize the Designer Analyzer features.")
    End Sub

    Private sDelayedHint As String
    Private sHintbtnCustomize As String

    Private Sub SetHintVariables()
        sHintbtnCustomize = "Check this button in order to customize the Designer Analyzer features."
    End Sub

    Private Sub btnCustomize_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCUstomize.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCustomize)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' VB string comparison treats Nothing as equal to "", so without the Is Nothing test the
        ' first empty hint after load would never start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the countdown, so only the hint chosen last, and left
            ' unchanged for 500 ms, is raised.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Errors here are ignored, including any raised by ShowHint handlers.
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        ' (-1, -1) always returns True and leaves the remembered position unchanged; the Static
        ' locals keep that position per instance, starting at 0.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If iLastX = X And iLastY = Y Then
                Return False
            Else
                iLastX = X : iLastY = Y
                Return True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint is still Nothing here, so this stores "" and starts the timer, and the
        ' default prompt appears 500 ms later.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    'CodeSMART/W Code (end)
End Class
