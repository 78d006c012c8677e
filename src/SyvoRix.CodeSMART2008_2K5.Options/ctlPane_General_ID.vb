''' <summary>
''' An options pane that loads and saves two settings, the {UserName} and {ComputerName} values,
''' each either the system default or custom text, under the "General" key of the HKCU settings
''' object. A host calls InitOptions to fill the radio buttons and text boxes and SaveOptions to
''' write them back. Focus and mouse movement over the controls produce help text through the
''' ShowHint event. Focus raises a hint at once. Mouse moves go through SetDelayedHint, which, with
''' ShowDescription's last-position fields, restarts a 500 ms timer whenever the hint text changes,
''' so a hint shows only after the pointer settles on one setting. Load fills the hint strings and
''' queues the general prompt.
''' </summary>
Friend Class ctlPane_General_ID
    Const S_REG_KEY = "General"

    Public Event ShowHint(ByVal HintMsg As String)

    Public Sub InitOptions()
        Dim sDefaultValue As String = ""
        Dim oUtils As SyvoRix.CodeSMART2008_2K5.Utility.Utils

        oUtils = New SyvoRix.CodeSMART2008_2K5.Utility.Utils

        With g_oAppSettings_HKCU
            ' The flags are stored as 1 or 0 by SaveOptions. A missing value defaults to 0, so the
            ' default option is chosen.
            optDefaultUserName.Checked = Not CBool(.GetSetting(S_REG_KEY, "CustomUserName", 0))
            ' Set explicitly because unchecking one radio button does not check its partner.
            optCustomUserName.Checked = Not optDefaultUserName.Checked
            ' When nothing is stored, the box shows the name from Utils, so switching to custom
            ' starts from the real value. The default argument is evaluated on every call, even
            ' when a value is stored.
            txtCustomUser.Text = .GetSetting(S_REG_KEY, "UserName", oUtils.GetUserName())
            ' Set directly because CheckedChanged does not fire when the radio button already held
            ' this value.
            txtCustomUser.Enabled = optCustomUserName.Checked

            optDefaultComputerName.Checked = Not CBool(.GetSetting(S_REG_KEY, "CustomComputerName", 0))
            optCustomComputerName.Checked = Not optDefaultComputerName.Checked
            txtCustomComputerName.Text = .GetSetting(S_REG_KEY, "ComputerName", oUtils.GetComputerName())
            txtCustomComputerName.Enabled = optCustomComputerName.Checked
        End With
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            ' Stored as 1 or 0, the form InitOptions reads back with CBool.
            .SaveSetting(S_REG_KEY, "CustomUserName", IIf(optCustomUserName.Checked, 1, 0))
            ' The text is saved even while the default option is chosen, so a custom value
            ' survives switching back and forth.
            .SaveSetting(S_REG_KEY, "UserName", txtCustomUser.Text)
            .SaveSetting(S_REG_KEY, "CustomComputerName", IIf(optCustomComputerName.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ComputerName", txtCustomComputerName.Text)
        End With
    End Sub

    Private Sub txtCustomComputerName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomComputerName.Enter
        RaiseEvent ShowHint(sHinttxtCustomComputerName)
        ' Selecting all the text lets typing replace the whole value.
        txtCustomComputerName.SelectionStart = 0
        txtCustomComputerName.SelectionLength = txtCustomComputerName.Text.Length
    End Sub
    Private Sub txtCustomUser_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomUser.Enter
        RaiseEvent ShowHint(sHinttxtCustomUser)
        txtCustomUser.SelectionStart = 0
        txtCustomUser.SelectionLength = txtCustomUser.Text.Length
    End Sub

    ''' <summary>
    ''' These handlers ignore the new Checked value and set Enabled only from which button raised
    ''' the event. InitOptions also sets Enabled directly after loading.
    ''' </summary>
    Private Sub optDefaultUserName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDefaultUserName.CheckedChanged
        txtCustomUser.Enabled = False
    End Sub
    Private Sub optCustomUserName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCustomUserName.CheckedChanged
        txtCustomUser.Enabled = True
    End Sub
    Private Sub optDefaultComputerName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDefaultComputerName.CheckedChanged
        txtCustomComputerName.Enabled = False
    End Sub
    Private Sub optCustomComputerName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCustomComputerName.CheckedChanged
        txtCustomComputerName.Enabled = True
    End Sub

    Private Sub optCustomUserName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCustomUserName.Enter
        RaiseEvent ShowHint(sHintoptCustomUserName)
    End Sub
    Private Sub optDefaultComputerName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDefaultComputerName.Enter
        RaiseEvent ShowHint(sHintoptDefaultComputerName)
    End Sub
    Private Sub optCustomComputerName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCustomComputerName.Enter
        RaiseEvent ShowHint(sHintoptCustomComputerName)
    End Sub
    Private Sub optDefaultUserName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDefaultUserName.Enter
        RaiseEvent ShowHint(sHintoptDefaultUserName)
    End Sub
    ''' <summary>
    ''' Raises the same hint as Enter, here when focus leaves this option after validation.
    ''' </summary>
    Private Sub optDefaultUserName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDefaultUserName.Validated
        RaiseEvent ShowHint(sHintoptDefaultUserName)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        On Error Resume Next

        ' MyBase.OnLoad raises Load, so Me_Load has filled the hint strings before the fonts are
        ' set. A failure in either font call is skipped by On Error Resume Next.
        MyBase.OnLoad(e)

        SetControlFont(txtCustomUser, g_dteMain)
        SetControlFont(txtCustomComputerName, g_dteMain)
    End Sub

    ''' <summary>
    ''' The SynchronizingObject is the pane, so Elapsed, and the ShowHint it raises, run on the UI
    ''' thread.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The hint waiting for the timer. It is Nothing until the first SetDelayedHint call, and after
    ''' that an empty string means the general prompt.
    ''' </summary>
    Dim sDelayedHint As String

    Dim sHinttxtCustomComputerName As String
    Dim sHinttxtCustomUser As String
    Dim sHintoptCustomUserName As String
    Dim sHintoptDefaultComputerName As String
    Dim sHintoptCustomComputerName As String
    Dim sHintoptDefaultUserName As String

    ''' <summary>
    ''' Called from Me_Load. Until then, every hint field is Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtCustomComputerName = "Enter here a custom value for the {ComputerName} standard parameter."
        sHinttxtCustomUser = "Enter here a custom value for the {UserName} standard parameter."
        sHintoptCustomUserName = "Check this option to provide a custom value for the {UserName} standard parameter."
        sHintoptDefaultComputerName = "Use this option if you want the {ComputerName} standard parameter to return the local computer name."
        sHintoptCustomComputerName = "Check this option to provide a custom value for the {ComputerName} standard parameter."
        sHintoptDefaultUserName = "Use this option if you want the {UserName} standard parameter to return the currently Windows logged-in user name."
    End Sub

    ''' <summary>
    ''' Mouse coordinates are relative to each control, so positions from different controls are
    ''' compared against the same last-position fields.
    ''' </summary>
    Private Sub txtCustomComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCustomComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCustomComputerName)
    End Sub
    Private Sub txtCustomUser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCustomUser.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCustomUser)
    End Sub
    Private Sub optCustomUserName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optCustomUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptCustomUserName)
    End Sub
    Private Sub optDefaultComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDefaultComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDefaultComputerName)
    End Sub
    Private Sub optCustomComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optCustomComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptCustomComputerName)
    End Sub
    Private Sub optDefaultUserName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDefaultUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDefaultUserName)
    End Sub


    ''' <summary>
    ''' Passing no hint queues the general prompt. The pair -1, -1 from Me_Load skips the position
    ''' check.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' The hint changes only after the pointer stays for 500 ms on controls sharing one hint. Each
    ''' change of hint text restarts the countdown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Repeated mouse events at the same coordinates are ignored unless the hint changes.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' The timer is restarted only when the hint text changes, so moving within the same
        ' control leaves a running countdown alone. For example, when the pointer goes from the
        ' pane onto txtCustomUser, the hint changes from empty and the timer restarts. If the
        ' pointer has not reached another setting by then, that hint shows 500 ms later.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                ' Created on first use, normally the call from Me_Load.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop followed by Start restarts the 500 ms countdown from zero.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping makes the timer fire once per restart; otherwise it would repeat every
        ' interval.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' The last control-relative mouse position stored by ShowDescription.
    ''' </summary>
    Dim iLastDescX As Integer
    Dim iLastDescY As Integer

    ''' <summary>
    ''' Returns False only when X and Y match the stored position. The pair -1, -1 returns True
    ''' without storing. Any other new position is stored as a side effect and returns True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf iLastDescX = X And iLastDescY = Y Then
            ShowDescription = False
        Else
            iLastDescX = X
            iLastDescY = Y

            ShowDescription = True
        End If
    End Function

    Private Sub ctlPane_General_ID_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Runs on every layout pass, keeping each text box placed right after its radio button's
        ' right edge.
        txtCustomUser.Left = optCustomUserName.Left + optCustomUserName.Width
        txtCustomComputerName.Left = optCustomComputerName.Left + optCustomComputerName.Width
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ' Queues the general prompt, which shows 500 ms later.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' The pane's own MouseMove fires only over its background, outside the setting controls,
        ' so this brings back the general prompt.
        ClearDescription(e.X, e.Y)
    End Sub
End Class
