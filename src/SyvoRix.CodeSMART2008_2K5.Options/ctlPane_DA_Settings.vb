' Opens the Designer Analyzer's own configuration from a single button and sends explanatory text
' to a hint area through the ShowHint event. Focus entering the button raises a hint at once.
' Mouse movement instead goes through SetDelayedHint, which stores the pending text and restarts a
' 500 ms timer whose Elapsed handler raises it. An empty pending text becomes the default message,
' which Load queues first.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Friend Class ctlPane_DA_Settings

    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub btnCustomize_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles btnCustomize.Click
        Dim oDA As ValdeTro.CDesignerAnalyzer

        Try
            oDA = New ValdeTro.CDesignerAnalyzer
            With oDA
                ' The analyzer is given the host environment, add-in, both settings stores,
                ' workspace and team database before CallDesignerAnalyzerOptions runs on it.
                .InitForOption( _
                    g_dteMain, _
                    g_addinMain, _
                    g_oAppSettings_HKCU, _
                    g_oAppSettings_HKLM, _
                    g_oWorkspace, _
                    g_oDbServer.gDbTeam _
                    )
                .CallDesignerAnalyzerOptions()
            End With
        Catch ex As Exception
            ' Any failure during setup or while the options run is reported to the user instead of
            ' escaping the click handler.
            Utils.ExceptionMessage("Exception while configuring 'Designer Analyzer'.", ex)
        Finally
            oDA = Nothing
        End Try

    End Sub

    Private Sub btnCustomize_Enter( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles btnCustomize.Enter
        ' Focus entry shows the hint immediately, bypassing the delay used for mouse hints.
        RaiseEvent ShowHint(sHintbtnCustomize)
    End Sub

    Private Sub btnCustomize_GotFocus( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles btnCustomize.GotFocus
        RaiseEvent ShowHint("Check this button in order to customize the Designer Analyzer features.")
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintbtnCustomize As String

    Private Sub SetHintVariables()
        sHintbtnCustomize = _
            "Check this button in order to customize the Designer Analyzer features."
    End Sub

    Private Sub btnCustomize_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles btnCustomize.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnCustomize)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription is evaluated first and records a changed position as a side effect, so
        ' position tracking happens on every call.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' Nothing equals "" here, so the first empty hint, from the Load call, is let through.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        sDelayedHint = sHint

        ' The timer is created lazily on the first accepted hint, normally the empty one Load
        ' queues.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop then Start restarts the countdown, so a hint appears 500 ms after the pending text
        ' last changed.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, since the SynchronizingObject is the pane. Errors are swallowed.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping here makes the auto-repeating timer fire once per accepted hint.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private m_iLastX As Integer
    Private m_iLastY As Integer

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' (-1, -1) is the Load sentinel: it always counts as new and does not overwrite the stored
        ' position.
        If (X = -1) And (Y = -1) Then
            ShowDescription = True
        ElseIf (X = m_iLastX) And (Y = m_iLastY) Then
            ShowDescription = False
        Else
            m_iLastX = X
            m_iLastY = Y
            ShowDescription = True
        End If

    End Function

    Private Sub Me_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles Me.MouseMove

        ' Moving over the pane itself, not the button, queues an empty hint so the default message
        ' comes back.
        Call ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles MyBase.Load
        On Error Resume Next

        Call SetHintVariables()
        Call ClearDescription(-1, -1)

    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing here keeps Elapsed from firing on a disposed pane.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
