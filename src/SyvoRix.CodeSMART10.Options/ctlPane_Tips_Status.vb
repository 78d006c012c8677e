' Loads and saves the on/off switch for Property Tips as a 1/0 "Enabled" value under the same
' PropertyTips key that the property list pane uses. InitOptions sets the check box from the
' stored value, and SaveOptions writes it back. The rest passes hint text to the host through
' ShowHint, at once on Enter and after a 500 ms wait on a shared timer for mouse moves, using the
' same logic as the property list pane.
#Region "Imports directives"
Imports System.Diagnostics.Debug
Imports System.ComponentModel

#End Region

Friend Class ctlPane_Tips_Status

#Region "Local variables"
    Public Event ShowHint(ByVal HintMsg As String)
    Private Const S_REG_KEY As String = "PropertyTips"
#End Region

#Region "Init options"
    ''' <summary>
    ''' A missing value defaults to 1, and the integer converts to Checked with any nonzero value
    ''' meaning checked.
    ''' </summary>
    Public Sub InitOptions()
        'Load options
        chkOpEnablePropTips.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 1))
    End Sub
#End Region

#Region "Save options"
    Public Sub SaveOptions()
        ' Writes 1 or 0, the form that InitOptions reads back.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enabled", IIf(chkOpEnablePropTips.Checked, 1, 0))
    End Sub
#End Region

#Region "chkOpEnablePropTips"
    Private Sub chkOpEnablePropTips_Enter(sender As Object, e As EventArgs) Handles chkOpEnablePropTips.Enter
        RaiseEvent ShowHint(sHintchkOpEnablePropTips)
    End Sub
#End Region

#Region "Methods"

#Region "Delayed hint handler"
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Holds the queued hint and stays Nothing until Me_Load's first call stores "".
    ''' </summary>
    Private sDelayedHint As String
#End Region

#Region "Set hint types and variables"
    Private sHintchkOpEnablePropTips As String

    ''' <summary>
    ''' Me_Load calls this before any handler reads the field.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkOpEnablePropTips = "Check this option if you want CodeSMART to display Property Tips in the active designer window."
    End Sub
#End Region

#Region "chkOpEnablePropTips"
    Private Sub chkOpEnablePropTips_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles chkOpEnablePropTips.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOpEnablePropTips)
    End Sub
#End Region

#Region "Mouse movement handler"

#Region "Clear description method"
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub
#End Region

#Region "Set delayed hint method"
    ''' <summary>
    ''' Only the hint text decides the result; ShowDescription still runs because Or does not
    ''' short-circuit, which keeps its last point current.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' The hint is queued again only on a changed hint; Stop then Start
        ' restarts the 500 ms wait.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            'Update hint
            sDelayedHint = sHint
            'Set delayed hint handler
            If oTmrDelayedHint Is Nothing Then
                ' Created on first use with a 500 ms interval, and the pane is its
                ' SynchronizingObject.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            Call oTmrDelayedHint.Stop()
            Call oTmrDelayedHint.Start()
        End If
    End Sub
#End Region

#Region "Set delayed hint timer handler"
    ''' <summary>
    ''' As in the property list pane, Elapsed runs on the pane's thread, so ShowHint is raised
    ''' on the UI thread. Stopping the timer makes each restart fire only once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        'Prepare to bail out on error
        On Error Resume Next
        'Stop timer
        Call oTmrDelayedHint.Stop()
        'Set hint
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
#End Region

#Region "ShowDescription"
    ''' <summary>
    ''' The (-1, -1) pair returns True and is not stored, a repeat of the last point returns False,
    ''' and any other point is stored and returns True.
    ''' </summary>
    Private Function ShowDescription(Optional X As Integer = -1, Optional Y As Integer = -1) As Boolean
        Static iLastX, iLastY As Integer
        '-1 means Dont Calculate
        If X = -1 And Y = -1 Then
            Return True
        ElseIf iLastX = X And iLastY = Y Then
            Return False
        Else
            iLastX = X
            iLastY = Y
            Return True
        End If

    End Function
#End Region

#Region "ctlPane_Tips_Status_MouseMove"
    ''' <summary>
    ''' Moving over the pane background queues "", which shows the generic prompt after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(e.X, e.Y)
    End Sub
#End Region

#Region "Me_Load"
    Private Sub Me_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Call SetHintVariables()
        ' Because "" differs from the initial Nothing, the generic prompt appears about 500 ms
        ' after loading.
        Call ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stops and disposes the timer and clears the field, so a later call would create a new
        ' timer.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region

#End Region

#End Region

End Class
