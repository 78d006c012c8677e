' Backs an options pane with one check box, stored as 1 or 0 under the ShowInOutputPane value of
' the Settings key in the user settings store. InitOptions loads it and SaveOptions writes it
' back. Focus raises ShowHint at once. Mouse moves route through SetDelayedHint and a half-second
' timer, which raises ShowHint with the hovered hint or a generic prompt.
Imports System.Timers

Imports CyvaTor.GlobalTypes

Friend Class ctlPane_Interface_Messages

    ' abstract

    '''''
    ' Implements the interface for the Interface >> Messages options 
    '''''

    Public Event ShowHint(ByVal HintMsg As String)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Events
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Const S_REG_KEY As String = "Settings"


    Public Sub New()
        InitializeComponent()
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Public interface: Common tab (stolen from frmOptions.vb)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub InitOptions()

        '----- Splash window
        chkOpSplashMsg.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowInOutputPane", 1)) <> 0


    End Sub

    ''' <summary>
    ''' Writes 1 or 0. InitOptions treats any nonzero value as checked and defaults to 1 when the
    ''' value is missing; it has no Try, so a failed read propagates to the caller.
    ''' </summary>
    Public Sub SaveOptions()

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowInOutputPane", IIf(chkOpSplashMsg.Checked, 1, 0))

    End Sub

    ''' <summary>
    ''' Focus shows the hint immediately without touching the delay timer.
    ''' </summary>
    Private Sub chkOpSplashMsg_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOpSplashMsg.Enter
        RaiseEvent ShowHint(sHintchkOpSplashMsg)
    End Sub



    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Hints stuff
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '----- Tooltips/Delayed hint
    Private WithEvents oTmrDelayedHint As Timers.Timer
    Private sDelayedHint As String


#Region " Declarations "
    '------ Hints
    Private sHintchkOpSplashMsg As String

#End Region

    '''''
    ' Initializes hint variables
    '''''
    Private Sub SetHintVariables()

        sHintchkOpSplashMsg = "Check this option if you want CodeSMART to automatically activate its output window pane " & _
                              "when adding status text to it."

    End Sub

    Private Sub chkOpSplashMsg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOpSplashMsg.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOpSplashMsg)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    ''' <summary>
    ''' The timer restarts only when the hint text changes, so moving within the check box keeps one
    ''' countdown running and the hint appears 500 ms after entering it.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' A mouse move that reports the same coordinates and hint as last time is ignored.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer

                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets a countdown that is already running.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' With the pane as SynchronizingObject, this and the ShowHint handlers run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Stopping here makes the repeating timer fire once per start.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' Returns False only for a repeat of the last point; (-1, -1) is always True and is not
    ''' stored. Example: (3, 4), (3, 4), (3, 5) gives True, False, True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static nLastX As Integer
        Static nLastY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf nLastX = X And nLastY = Y Then
            ShowDescription = False
        Else
            nLastX = X
            nLastY = Y
            ShowDescription = True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' Background moves carry an empty hint, which leads to the generic prompt.
        ClearDescription(e.X, e.Y)

    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        '----- Init our key variables
        SetHintVariables()

        ' With sDelayedHint still Nothing, this creates and starts the timer, so the generic
        ' prompt shows after 500 ms.
        ClearDescription(-1, -1)

    End Sub


End Class
