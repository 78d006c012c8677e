Option Explicit On
Imports System.Timers   'used in order to display the shortcut hints in delayed mode.

Friend Class ctlPane_SP_Settings
    'lets you save the app settings on each "lost focus/unchecked ect (an object event)"
    'rather then saving all the settings on a "click on save all button (central event)"
    'by declaring one global object containing the settings and accesible in all the app

    Private Const S_REG_KEY As String = "Spelling"
    Private sDelayedHint As String
    Private sHintchkDblClick As String


#Region "Code for displaying hints in a delayed mode"
    '"Delayed mode" means that the hint will be displayed after
    'a small delay (not immediately after the mouse enters the
    'controls area. The purpose is to not fill the screen up
    'with too many popups
    Private WithEvents oTmrDelayedHint As System.Timers.Timer         'The delayed hint display timer

    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub chkDblClick_Enter(ByVal sender As Object, _
                            ByVal e As System.EventArgs) _
                            Handles chkDblClick.Enter
        ' Keyboard focus shows the hint at once, without the delay.
        RaiseEvent ShowHint(sHintchkDblClick)
    End Sub

    ''' <summary>
    ''' Must run before any hint is raised. Me_Load calls it first.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkDblClick = "Use this option in order to configure how should a double-click be handled in the spelling checker result list."
    End Sub
    'Events for displaying quick explanations for the currently hovered control
    Private Sub chkDblClick_MouseMove(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.MouseEventArgs) _
                                Handles chkDblClick.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDblClick)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
                               Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' Only a change of hint text restarts the countdown. Moving within the same control lets
        ' the pending hint still fire.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            'Create the delayed hint timer if it doesn't exists:
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            'Reset the delayed hint timer:
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed runs on the UI thread, and ShowHint
    ''' handlers raised here run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, _
                                        ByVal e As Timers.ElapsedEventArgs) _
                                        Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' AutoReset defaults to true, so stopping here makes each Start produce one hint.
        oTmrDelayedHint.Stop()

        'Raise the hint event only if the text is not an empty one.
        'If it is an empty one then raise a certain event with a certain explanation:
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint( _
                "Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
#End Region
    
#Region "The section that ensures the user settings are saved and loaded.."
    Public Sub InitOptions()


        ' A missing value defaults to 1, so the box starts checked. Any nonzero stored value reads
        ' as checked.
        chkDblClick.Checked = CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SuggestOnDblClick", 1)) <> 0

    End Sub

    Public Sub SaveOptions()
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "SuggestOnDblClick", IIf(chkDblClick.Checked, 1, 0))

    End Sub
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                    Optional ByVal Y As Integer = -1) As Boolean
        'The purpose of this method is ensure that UserControle.MouseMove
        'event is raised only when the mouse has slightly moved since the last
        'detected move

        Static LastX As Integer, LastY As Integer
        ' Static LastX and LastY are shared by the checkbox and the pane, whose mouse coordinates
        ' are relative to different controls. The pair (-1, -1) always passes and never updates
        ' the stored point.
        If X = -1 And Y = -1 Then
            Return True
        ElseIf LastX = X And LastY = Y Then
            ' Repeated MouseMove events at an unchanged point are ignored, so they do not re-arm
            ' the hint timer.
            Return False
        Else
            LastX = X
            LastY = Y
            Return True
        End If
    End Function
#End Region

#Region "Form events for this control.."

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
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        'Set texts for hints during load:
        SetHintVariables()

        ClearDescription(-1, -1)
    End Sub
#End Region
End Class
