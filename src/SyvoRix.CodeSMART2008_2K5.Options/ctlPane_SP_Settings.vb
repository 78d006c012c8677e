Option Explicit On
Imports SyvoRix.CodeSMART2008_2K5.Globals

Friend Class ctlPane_SP_Settings

#Region " Private member vars."

    'Event that sends what control is currently being hovered over
    Public Event ShowHint(ByVal HintMsg As String)
    'One of the registry keys where we're storing some of our settings
    Private Const S_REG_KEY = "Spelling"

#End Region

#Region " Public functions."

    ''' <summary>
    ''' A missing setting defaults to 1, so the option starts checked, and any nonzero stored number
    ''' counts as checked.
    ''' </summary>
    Public Sub InitOptions()
        'reads the settings from the registry and puts
        'them into form controls for display

        chkDblClick.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SuggestOnDblClick", 1)) <> 0

    End Sub

    Public Sub SaveOptions()
        'reads the settings from the form controls and save
        'them into the reg for use later

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "SuggestOnDblClick", IIf(chkDblClick.Checked, 1, 0))

    End Sub

#End Region

#Region " Dispaying Hints"

    Private Sub chkDblClick_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDblClick.Enter
        ' Focus shows the hint at once, without the delay.
        RaiseEvent ShowHint(sHintchkDblClick)
    End Sub

    Private WithEvents oTmrDelayedHint As Timers.Timer
    Private sDelayedHint As String

    Dim sHintchkDblClick As String

    'Spell handlers
    Private Sub SetHintVariables()
        sHintchkDblClick = "Use this option in order to configure how should a double-click be handled in the spelling checker result list."
    End Sub

    Private Sub chkDblClick_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDblClick.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDblClick)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Clear the delayed description
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' A new hint text restarts the 500 ms timer, and a repeat event at the same point is dropped.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Change the delayed description, restarting the timer.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            'first time initialization of the timer
            ' Start or restart the description timer.
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread because the SynchronizingObject is the pane.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Show the delayed description
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim m_iLastX As Integer
    Dim m_iLastY As Integer

    ''' <summary>
    ''' (-1, -1) always passes, and otherwise an event at the last recorded point is dropped.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If m_iLastX = X And m_iLastY = Y Then
                ShowDescription = False
            Else
                m_iLastX = X
                m_iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint is still Nothing here; SetDelayedHint lets this first empty hint start the
        ' timer.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Release the description timer along with the pane
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

End Class
