' Shows hint text for the Designer Analyzer options pane and opens that feature's customization
' dialog. Mouse movement over the button or the pane goes to SetDelayedHint, which records the
' pointer position through ShowDescription. When the wanted hint text changes, SetDelayedHint
' restarts a 500 ms timer. The timer's Elapsed handler then raises ShowHint with the pending text,
' or with a default prompt when that text is empty. Load fills the hint text and queues the
' default prompt, and Disposed releases the timer.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Environment
Imports SyvoRix.CodeSMART10.Globals
Imports EnvDTE
Imports EnvDTE80

Friend Partial Class ctlPane_DA_Settings

    ''' <summary>
    ''' Raised with the text the host should display. It is also raised from the hint timer, on
    ''' the UI thread.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
#Region "Click"
    ''' <summary>
    ''' A new analyzer object is created on each click and initialized from the shared global DTE,
    ''' add-in, HKCU and HKLM settings, workspace and team database objects before
    ''' CallDesignerAnalyzerOptions is called. An exception from either call is reported through
    ''' Utils.ExceptionMessage.
    ''' </summary>
    Private Sub btnCustomize_Click(sender As System.Object, e As EventArgs) Handles btnCustomize.Click
        Try
            Dim oDesignerAnalyzer As New EvriVel.CDesignerAnalyzerClass
            oDesignerAnalyzer.InitForOption(GlobalTypes.g_dteMain, _
                                            GlobalTypes.g_addinMain, _
                                            GlobalTypes.g_oAppSettings_HKCU, _
                                            GlobalTypes.g_oAppSettings_HKLM, _
                                            GlobalTypes.g_oWorkspace, _
                                            GlobalTypes.g_oDbServer.gDbTeam)
            oDesignerAnalyzer.CallDesignerAnalyzerOptions()
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while configuring 'Designer Analyzer'.", ex)
        Finally
        End Try
    End Sub

    Private Sub btnCustomize_Enter(sender As Object, e As EventArgs) Handles btnCustomize.Enter
        RaiseEvent ShowHint(sHintbtnCustomize)
    End Sub

    Private Sub btnCustomize_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustomize.GotFocus
        RaiseEvent ShowHint("Check this button in order to customize the Designer Analyzer features.")
    End Sub
#End Region
#Region "Flyover"
    ''' <summary>
    ''' Created on the first SetDelayedHint call and reused after that, so a hint appears 500 ms
    ''' after the last change of hint text.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    Private sHintbtnCustomize As String

#Region "Set the variables that will hold the description"
    Private Sub SetHintVariables()
        sHintbtnCustomize = "Check this button in order to customize the Designer Analyzer features."
    End Sub
#End Region

#Region "Mouse Move events on all Options Controls"
    Private Sub btnCustomize_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCustomize.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCustomize)
    End Sub
#End Region

    Private Sub ClearDescription(ByVal X As Int32, ByVal Y As Int32)
        SetDelayedHint(X, Y)
    End Sub
    ''' <summary>
    ''' Or evaluates both operands, so ShowDescription always runs and records the position, but the
    ''' timer restarts only when sHint differs from the pending text. Example: moving from the
    ''' button onto the pane background (empty hint) restarts the timer, while further moves on the
    ''' background leave it running.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Int32, ByVal Y As Int32, Optional ByVal sHint As String = "")
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' System.Timers.Timer has the pane as SynchronizingObject here, so this runs on the UI thread.
    ''' Any error is skipped.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
    Private iX As Int32
    Private iY As Int32
    ''' <summary>
    ''' A call with (-1, -1) always returns True without storing the point. Otherwise the function
    ''' returns False only when the point equals the last stored one, such as (10, 5) twice in a
    ''' row, and stores any new point.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
        If X = -1 And Y = -1 Then
            Return True
        ElseIf iX = X And iY = Y Then
            Return False
        Else
            iX = X
            iY = Y
            Return True
        End If
    End Function
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint starts as Nothing, which String.Equals treats as unequal to the empty hint.
        ' This call therefore stores an empty string and starts the timer, and 500 ms later the
        ' default prompt is raised.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stopping and disposing the timer here keeps it from raising Elapsed on a pane that is
        ' gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region
End Class
