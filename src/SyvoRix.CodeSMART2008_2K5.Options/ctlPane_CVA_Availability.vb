Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports Microsoft.VisualBasic
''' <summary>
''' Options page with one check box that turns the Code View Assistant on or off under the per-user
''' "CVA" key.
''' </summary>
Friend Class ctlPane_CVA_Availability
    Inherits System.Windows.Forms.UserControl

    Public Event ShowHint(ByVal HintMsg As String)
    Private m_bEnable As Boolean = False
    Private Const S_REG_KEY As String = "CVA"
    Public ReadOnly Property EnableChanged() As Boolean
        Get
            Return m_bEnable
        End Get
    End Property


    Public Sub InitOptions()
        ' to initialize the options for the CVA pane
        chkEnable.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 1))
        m_bEnable = chkEnable.Checked
    End Sub
    Public Sub SaveOptions()
        ' to save the options for the CVA pane to registry
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enabled", IIf(chkEnable.Checked, 1, 0))
        ' After this, m_bEnable is True if the box differs from the loaded state, and otherwise
        ' False. EnableChanged returns this field.
        m_bEnable = (chkEnable.Checked <> m_bEnable)
    End Sub
    Private Sub chkEnable_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnable.Enter
        RaiseEvent ShowHint(sHintchkEnable)
    End Sub
    Private WithEvents oTmrDelayedHint As System.Timers.Timer  'delayed descriptions
    Private sDelayedHint As String 'delayed description
    'mouse events for setting delayed hints
    Private sHintchkEnable As String  'description

    Private Sub SetHintVariables()
        sHintchkEnable = "Check to enable Code View Assistant."
    End Sub
    Private Sub chkEnable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' sets the delayed description variable if new description is different from old, and turns on the oTmrDelayedDescription object 
        ' continous movement(due to different currPos) does not cause the object to be off but only causes sDelayedDescription to continously change
        ' the oTmrDelayedDescription only times out after 500 mSeconds of STATIC mouse-movements
        ' thus the timer does not fire until mouse is static for 500 mS
        If (Not ShowDescription(X, Y)) AndAlso sHint = sDelayedHint Then Return
        ' Restarts the timer only when the hint text changes, so further movement over the same
        ' control does not postpone its hint.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If (oTmrDelayedHint Is Nothing) Then
                oTmrDelayedHint = New System.Timers.Timer  'timer objects
                oTmrDelayedHint.Interval = 500 '.5 second
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub
    ''' <summary>
    ''' The SynchronizingObject is the pane, so this runs on the UI thread. Stopping here makes
    ''' each start fire once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed 'timer object used to delay descriptions
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'to test whether mouse-movement is significant enough to show a new description for a static control
        Static PrevX, PrevY As Integer
        If X = -1 And Y = -1 Then Return True
        ' The static values persist between calls, so a repeat event at the same point returns
        ' False. (-1, -1) always passes and does not update them.
        If PrevX = X And PrevY = Y Then Return False
        PrevX = X : PrevY = Y
        Return True
    End Function
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        '''' define description of settings here
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub
    Private Sub Me_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If (oTmrDelayedHint IsNot Nothing) Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
