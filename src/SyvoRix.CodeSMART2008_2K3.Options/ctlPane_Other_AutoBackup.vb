' Options pane with one checkbox that turns backup copies on or off. The setting is read from and
' written to the AutoBackup section of g_oAppSettings_HKCU as 1 or 0. Hovering the checkbox queues
' its hint text, and moving over the pane's background queues an empty hint. A 500 ms timer then
' raises ShowHint with the queued text, or with a default prompt if the text is empty. Me_Load
' fills the hint strings and then queues the first, empty hint, so the prompt appears shortly
' after the pane loads.
Option Strict On
Option Explicit On

Friend Class ctlPane_Other_AutoBackup

    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Event ShowHint(ByVal HintMsg As String)

    '//registry key for preferences
    Private Const S_REG_KEY As String = "Settings"

    Private sDelayedHint As String

    Private sHintchkBackup As String

    Public Sub New()

        Me.InitializeComponent()

    End Sub

    Public Sub InitOptions()

        With g_oAppSettings_HKCU

            ' Any nonzero stored value counts as enabled; when nothing is stored, the default 0
            ' leaves the box unchecked.
            Me.chkBackup.Checked = CInt(.GetSetting("AutoBackup", "Enabled", 0)) <> 0

        End With

    End Sub

    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            .SaveSetting("AutoBackup", "Enabled", IIf(Me.chkBackup.Checked, 1, 0))
        End With

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.chkBackup.Checked = Not Me.chkBackup.Checked

    End Sub

    Private Sub chkBackup_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackup.Enter

        RaiseEvent ShowHint(sHintchkBackup)

    End Sub

    Private Sub SetHintVariables()

        sHintchkBackup = "Check this option if you want CodeSMART to create a backup copy whenever a save operation (manually triggered or through AutoSave) is performed on a file."

    End Sub

    Private Sub chkBackup_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkBackup.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkBackup)

    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription returns False when the mouse reports the same X and Y as the last call,
        ' so repeated events at one spot with an unchanged hint do nothing.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' StrComp treats Nothing like an empty string, so the Is Nothing test is what lets the
        ' first empty hint from Me_Load start the timer.
        If StrComp(sHint, sDelayedHint) <> 0 OrElse sDelayedHint Is Nothing Then

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then

                oTmrDelayedHint = New System.Timers.Timer
                ' Makes Elapsed run on this control's UI thread, so ShowHint handlers can safely
                ' touch controls.
                oTmrDelayedHint.SynchronizingObject = Me

                'set initial time to 500 ms
                oTmrDelayedHint.Interval = 500

            End If

            'stop the timer
            oTmrDelayedHint.Stop()

            'start the timer
            oTmrDelayedHint.Start()

        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' The timer repeats by default, so stopping it here makes it fire once for each queued
        ' hint.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then

            RaiseEvent ShowHint(sDelayedHint)

            Exit Sub
        End If

        RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")

    End Sub

    ''' <summary>
    ''' Last mouse position seen by ShowDescription; checkbox and pane events both write here,
    ''' although their coordinates are relative to different controls.
    ''' </summary>
    Private X_LastTime As Integer
    Private Y_LastTime As Integer

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' The load-time call passes (-1, -1), which always returns True and is not stored as the
        ' last position.
        If X = -1 And Y = -1 Then
            Return True

        ElseIf X = X_LastTime And Y = Y_LastTime Then
            Return False

        Else

            X_LastTime = X
            Y_LastTime = Y

            Return True

        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        On Error Resume Next

        SetHintVariables()

        ClearDescription(-1, -1)

    End Sub

End Class
