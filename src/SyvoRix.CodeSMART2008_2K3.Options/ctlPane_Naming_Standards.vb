' Options pane that opens the Naming Standards Manager from its button and reports hover hints
' through the ShowHint event after a half-second delay. Moving the mouse over the button queues
' that button's hint text, and moving it over the pane background queues an empty hint, which
' becomes the default prompt when the timer fires. SetDelayedHint restarts the timer only when the
' queued text changes, and ShowDescription ignores repeated events at the same coordinates. Load
' sets the button's hint text and queues the default prompt, and Disposed stops and releases the
' timer.
Imports SyvoRix.CodeSMART2008_2K3.Globals


Friend Class ctlPane_Naming_Standards

    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created on first use; SynchronizingObject set to the control makes Elapsed run on the UI
    ''' thread, so ShowHint is raised there.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Private sDelayedHint As String
    Private sHintchkBackup As String

    Public Sub New()
        MyBase.New()
        'This call must be in New due to Visual Studio's designer:
        InitializeComponent()
    End Sub

#Region "Naming Standards button"

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        RaiseEvent ShowHint("Click to open the Naming Standards Manager.")
    End Sub

    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Try
            Dim oStandardsManager As New Standards.StandardsManager(g_dteMain, _
                        g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)

            oStandardsManager.ShowManager()
            oStandardsManager = Nothing

        Catch oEx As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", oEx)
        End Try

    End Sub

#End Region

#Region "Delayed Hint Description"

    Private Sub SetHintVariables()

        sHintchkBackup = "Click to open the Naming Standards Manager."

    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkBackup)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription is always evaluated first, so the pointer position is recorded even when
        ' the hint differs.
        If (Not ShowDescription(X, Y)) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' On load sHint is "" and sDelayedHint is Nothing; VB treats these as equal, so the Is
        ' Nothing test is what queues the first hint.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                ' Create the timer and wire it up
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.SynchronizingObject = Me
                oTmrDelayedHint.Interval = 500
            End If


            'Restart the timer
            oTmrDelayedHint.Stop()
            ' Restarting resets the 500 ms countdown, so a hint appears only after the pointer
            ' stays over one area.
            oTmrDelayedHint.Start()
        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
    Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' The timer would otherwise keep repeating, so each queued hint is raised once.
        oTmrDelayedHint.Stop()

        ' An empty hint means the pointer is over the pane background.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static iLastX As Integer
        Static iLastY As Integer

        ' The -1, -1 pair skips the repeat filter and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            Return True
        End If

        ' Static locals start at zero, so a first move to (0, 0) counts as a repeat.
        If iLastX = X And iLastY = Y Then
            Return False
        End If

        iLastX = X
        iLastY = Y

        Return True

    End Function

#End Region

#Region "Form Events"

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

#End Region

End Class
