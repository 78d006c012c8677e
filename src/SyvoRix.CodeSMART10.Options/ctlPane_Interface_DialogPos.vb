' Loads and saves two dialog-placement preferences through the shared per-user settings object:
' whether dialogs open centered or at their last position, and which display counts as current
' when centering. InitOptions fills the radio buttons and SaveOptions writes them back as 1/0
' under the "Settings" key. Focusing a radio button raises ShowHint at once. Mouse movement
' instead goes through SetDelayedHint, which restarts a 500 ms timer so the hint is raised only
' after the pointer has settled. Load fills the hint texts, and Disposed tears down the timer.
Imports VB = Microsoft.VisualBasic
Imports DraraRen
Friend Class ctlPane_Interface_DialogPos
    Inherits System.Windows.Forms.UserControl

    Public Event ShowHint(ByVal HintMsg As String)

    Private Const S_REG_KEY As String = "Settings"

    ''' <summary>
    ''' Created lazily by the first SetDelayedHint call; being WithEvents, its Elapsed handler
    ''' attaches when it is assigned there.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting for the timer: Nothing until the first SetDelayedHint call, and an empty string
    ''' makes Elapsed show the generic prompt.
    ''' </summary>
    Dim sDelayedHint As String

#Region "Multilingual support related text strings"
    Dim sHintradAlwaysSave As String
    Dim sHintradAlwaysCenter As String
    Dim sHintradMouse As String
    Dim sHintradNETide As String
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitOptions()
        'Load Environment Tab Options from registry:

        ' Instantiate objects to handle initialization procedure.
        Dim oAppSettings As CAppSettings : oAppSettings = g_oAppSettings_HKCU

        Dim iMultiMOn As Integer
        Dim oSMetrics As CSysMetrics : oSMetrics = New CSysMetrics
        Dim iTmp As Integer
        ' Starting at 1 means a failing GetMetric call is treated as a single monitor.
        iTmp = 1
        Try
            iTmp = oSMetrics.GetMetric(ESysMetric.eSysMetric_Monitors)
        Catch ex As Exception
        End Try
        ' The monitor count only picks the default used when no value is stored, e.g. two monitors
        ' give iMultiMOn = 1, so centering is preselected on first use.
        If iTmp > 1 Then
            iMultiMOn = 1
        Else
            iMultiMOn = 0
        End If

        With Me
            ' The stored value, or the default, is assigned to a Boolean property, so a stored 1
            ' checks the button and 0 leaves it unchecked.
            .radAlwaysCenter.Checked = oAppSettings.GetSetting(S_REG_KEY, "AlwaysCenter", iMultiMOn)
            ' Each pair stores one value only; its partner is set to the opposite so exactly one
            ' button per pair is checked.
            .radAlwaysSave.Checked = (.radAlwaysCenter.Checked = False)
            Me.radMouse.Checked = oAppSettings.GetSetting(S_REG_KEY, "ContainingMouseCursor", 0)
            Me.radNETide.Checked = (Me.radMouse.Checked = False)
            ' Choosing a display only matters when centering, so that group is disabled while
            ' "save position" is chosen; nothing here re-enables it.
            If .radAlwaysSave.Checked Then
                Me.pnlPanel2.Enabled = False
                Me.lblConsider.Enabled = False
                Me.radMouse.Enabled = False
                Me.radNETide.Enabled = False
            End If
        End With

        ' Clear object references.
        oAppSettings = Nothing
    End Sub
    Public Sub SaveOptions()
        ' Instantiate objects to handle the save options procedure.
        Dim oAppSettings As CAppSettings : oAppSettings = g_oAppSettings_HKCU

        ' Save environment tab options to registry:
        oAppSettings.SaveSetting(S_REG_KEY, "AlwaysCenter", IIf(radAlwaysCenter.Checked, 1, 0))
        oAppSettings.SaveSetting(S_REG_KEY, "ContainingMouseCursor", IIf(radMouse.Checked, 1, 0))
    End Sub
    ''' <summary>
    ''' Mirrors the enabling rule in InitOptions so the display group follows the user's choice.
    ''' </summary>
    Private Sub radAlwaysSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysSave.Click
        If Me.radAlwaysSave.Checked = True Then
            Me.pnlPanel2.Enabled = False
            Me.lblConsider.Enabled = False
            Me.radMouse.Enabled = False
            Me.radNETide.Enabled = False
        End If
    End Sub
    Private Sub radAlwaysCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysCenter.Click
        If Me.radAlwaysCenter.Checked = True Then
            Me.pnlPanel2.Enabled = True
            Me.lblConsider.Enabled = True
            Me.radMouse.Enabled = True
            Me.radNETide.Enabled = True
        End If
    End Sub

    Private Sub radAlwaysSave_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysSave.Enter
        RaiseEvent ShowHint(sHintradAlwaysSave)
    End Sub
    Private Sub radAlwaysCenter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysCenter.Enter
        RaiseEvent ShowHint(sHintradAlwaysCenter)
    End Sub
    Private Sub radMouse_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radMouse.Enter
        RaiseEvent ShowHint(sHintradMouse)
    End Sub
    Private Sub radNETide_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNETide.Enter
        RaiseEvent ShowHint(sHintradNETide)
    End Sub
    Private Sub lblSimpleMOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSimpleMOn.Click
        ' The label acts as a shortcut: it checks the radio button, then runs its Click handler so
        ' the enabling rule is applied too.
        On Error Resume Next   '  Fails if invoked before a control is created
        Me.radAlwaysSave.Checked = True
        Call radAlwaysSave_Click(sender, e)
    End Sub
    Private Sub lblRecMultiMon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRecMultiMon.Click
        On Error Resume Next   '  Fails if invoked before a control is created
        Me.radAlwaysCenter.Checked = True
        Call radAlwaysCenter_Click(sender, e)
    End Sub

    Private Sub SetHintVariables()
        sHintradAlwaysSave = "Perfect for single monitor systems, this setting instructs CodeSMART to always open windows at the last position they were closed at."
        sHintradAlwaysCenter = "On multiple monitor systems, check this to make sure CodeSMART windows are always opened centered on the current display."
        sHintradMouse = "The current display will always be considered the one that contains the mouse cursor."
        sHintradNETide = "The current display will always be considered the one that contains the active Visual Studio session."
    End Sub
#Region "Show Hints:"
    Private Sub radAlwaysSave_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAlwaysSave.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradAlwaysSave)
    End Sub
    Private Sub radAlwaysCenter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAlwaysCenter.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradAlwaysCenter)
    End Sub
    Private Sub radMouse_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radMouse.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradMouse)
    End Sub
    Private Sub radNETide_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radNETide.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradNETide)
    End Sub
    ''' <summary>
    ''' Called with no hint text, so the pending hint becomes empty and the generic prompt is shown
    ''' after the delay.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Only a changed hint restarts the timer; moving within the same control changes the
        ' position but not the text, so the countdown is left running. On the Load call
        ' ShowDescription(-1, -1) is True and sDelayedHint is Nothing, so "" is stored and the
        ' timer starts.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop followed by Start restarts the countdown, so the hint is raised 500 ms
                ' after the last change, not the first.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Elapsed is raised on the UI thread because the pane is the SynchronizingObject, so
        ' ShowHint handlers are called there too.
        On Error Resume Next  ' To allow receiving events even after the form is closed
        ' Stopped here so each change raises ShowHint once instead of every 500 ms.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
    ''' <summary>
    ''' Remembers the last coordinates in Static variables shared by all callers. (-1, -1) forces
    ''' True without updating them; the same X and Y as last time give False. Coordinates come from
    ''' whichever control raised MouseMove, so points on different controls can compare equal. The
    ''' statics start at 0, so a first call at (0, 0) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iX As Integer
        Static iY As Integer
        If X = -1 And Y = -1 Then
            Return True
        Else
            If iX = X And iY = Y Then
                Return False
            Else
                iX = X
                iY = Y
                Return True
            End If
        End If
    End Function
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next  '  Fails if invoked before a control is created
        ' The hint texts must be set before any hint is raised; the following call schedules the
        ' generic prompt.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops and releases the timer so no Elapsed event fires on a disposed pane.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region
End Class
