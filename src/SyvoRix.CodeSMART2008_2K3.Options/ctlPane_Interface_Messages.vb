' Keeps one setting, ShowInOutputPane under Settings, as a 1 or 0 value shown by a single
' checkbox. InitOptions reads it and SaveOptions writes it. Moving over the checkbox queues its
' hint on a 500 ms timer, and moving over the background queues the generic prompt. Focus raises
' the hint at once through ShowHint.
Imports System.Timers

Friend Class ctlPane_Interface_Messages

    Private Const S_REG_KEY As String = "Settings"

    Private WithEvents oTmrDelayedHint As Timers.Timer

    Public Event ShowHint(ByVal HintMsg As String)

    Private sDelayedHint As String
    Private sHintchkOpSplashMsg As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Public -- External Subs & Functions "

    Public Sub InitOptions()
        ' A missing value defaults to 1, so the box starts checked; any nonzero integer converts
        ' to True.
        chkOpSplashMsg.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowInOutputPane", 1))
    End Sub

    Public Sub SaveOptions()
        Const bCHECKED As Boolean = True
        ' Checked writes 1 and unchecked writes 0, the values InitOptions reads back.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowInOutputPane", IIf(chkOpSplashMsg.Checked = bCHECKED, 1, 0))
    End Sub

#End Region

#Region " Hint Pane -- Helper Subs & Functions "

    Private Sub chkOpSplashMsg_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOpSplashMsg.Enter
        ' Raised directly on focus, without the timer delay.
        RaiseEvent ShowHint(sHintchkOpSplashMsg)
    End Sub

    Private Sub SetHintVariables()
        sHintchkOpSplashMsg = "Check this option if you want CodeSMART to automatically activate its output window pane when adding status text to it."
    End Sub

    Private Sub chkOpSplashMsg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOpSplashMsg.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOpSplashMsg)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription is always evaluated first and records the pointer; an unmoved pointer
        ' with the same hint leaves the timer alone.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' Repeated moves within one control keep the same hint and do not restart the countdown.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then Exit Sub

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer
            oTmrDelayedHint.Interval = 500
            ' Runs Elapsed on this control's thread so ShowHint handlers can update controls.
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Restarting shows only the latest hint change, 500 ms after it.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()

        ' An empty hint, set by ClearDescription, falls back to the generic prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Dim bShow As Boolean
        Static nSameX As Integer
        Static nSameY As Integer

        ' (-1, -1) counts as a move without being recorded; coordinates equal to the last recorded
        ' ones return False, e.g. (3, 8) twice gives True then False.
        If X = -1 And Y = -1 Then
            bShow = True
        ElseIf nSameX = X And nSameY = Y Then
            'Dont waste the event if the mouse has not really moved
            bShow = False
        Else
            nSameX = X
            nSameY = Y
            bShow = True
        End If

        Return bShow
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stops the timer so Elapsed no longer fires after disposal.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

#End Region

End Class
