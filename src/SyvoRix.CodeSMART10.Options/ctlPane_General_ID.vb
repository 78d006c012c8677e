' Options pane where the user chooses whether the {UserName} and {ComputerName} parameters come
' from the system or from custom text. The choices are read from and written to the "General"
' section of g_oAppSettings_HKCU. The host calls InitOptions to fill the controls and SaveOptions
' to store them. Radio-button handlers enable or disable the matching text box. Focus events raise
' ShowHint at once, while mouse moves go through SetDelayedHint, which restarts a 500 ms timer so
' a hint shows only after the pointer settles on a new control.
#Region " Imports "


Imports SyvoRix.CodeSMART10.Utility
Imports DraraRen
Imports AxCsXmlCommentsNet10

#End Region

Friend Class ctlPane_General_ID

#Region " Constructor "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    ' Raise this event to display a quick explanation when the
    ' option box gets focus.
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Section name shared by InitOptions and SaveOptions; both must also use the same value names,
    ''' or saved choices will not reload.
    ''' </summary>
    Private Const S_REG_KEY As String = "General"

#Region " InitOptions "

    Public Sub InitOptions()

        'Load the global options
        Dim oUtils As New Utils

        With g_oAppSettings_HKCU
            ' A stored 1 means custom and 0 means default. A missing value falls back to 0, so the
            ' default radio is selected on first use.
            optDefaultUserName.Checked = Not CBool(.GetSetting(S_REG_KEY, _
                          "CustomUserName", 0))
            optCustomUserName.Checked = Not optDefaultUserName.Checked
            ' With no stored UserName, the box shows the name from Utils.GetUserName, so saving
            ' without edits stores that name.
            txtCustomUser.Text = .GetSetting(S_REG_KEY, _
                        "UserName", oUtils.GetUserName)
            ' Setting Checked raises CheckedChanged only when the value changes, so Enabled is set
            ' directly to match the loaded state in every case.
            txtCustomUser.Enabled = optCustomUserName.Checked

            optDefaultComputerName.Checked = Not CBool(.GetSetting(S_REG_KEY, _
                          "CustomComputerName", 0))
            optCustomComputerName.Checked = Not optDefaultComputerName.Checked
            txtCustomComputerName.Text = .GetSetting(S_REG_KEY, _
                        "ComputerName", oUtils.GetComputerName)
            txtCustomComputerName.Enabled = optCustomComputerName.Checked

        End With

    End Sub

#End Region

#Region " SaveOptions "

    ''' <summary>
    ''' Both text boxes are written even while the default option is selected, so typed custom
    ''' values survive a switch back to default.
    ''' </summary>
    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            ' IIf turns the selection into 1 or 0, which InitOptions reads back with CBool, where
            ' nonzero means custom.
            .SaveSetting(S_REG_KEY, _
                            "CustomUserName", IIf(optCustomUserName.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, _
                            "UserName", txtCustomUser.Text)

            .SaveSetting(S_REG_KEY, _
                            "CustomComputerName", IIf(optCustomComputerName.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, _
                            "ComputerName", txtCustomComputerName.Text)

        End With
    End Sub

#End Region

#Region " txtCustomComputerName_Enter "

    ''' <summary>
    ''' Focus shows the hint at once, with no timer delay. Selecting the whole text lets typing
    ''' replace the current value.
    ''' </summary>
    Private Sub txtCustomComputerName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomComputerName.Enter
        RaiseEvent ShowHint(sHinttxtCustomComputerName)
        txtCustomComputerName.SelectionStart = 0
        txtCustomComputerName.SelectionLength = txtCustomComputerName.Text.Length
    End Sub

#End Region

#Region " txtCustomUser_Enter "

    Private Sub txtCustomUser_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomUser.Enter
        RaiseEvent ShowHint(sHinttxtCustomUser)
        txtCustomUser.SelectionStart = 0
        txtCustomUser.SelectionLength = txtCustomUser.Text.Length
    End Sub

#End Region

#Region " optDefaultUserName_CheckedChanged "

    ''' <summary>
    ''' Runs when this radio is either checked or unchecked, and sets a fixed value without reading
    ''' Checked.
    ''' </summary>
    Private Sub optDefaultUserName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultUserName.CheckedChanged
        txtCustomUser.Enabled = False
    End Sub

#End Region

#Region " optCustomUserName_CheckedChanged "

    Private Sub optCustomUserName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomUserName.CheckedChanged
        txtCustomUser.Enabled = True
    End Sub

#End Region

#Region " optDefaultComputerName_CheckedChanged "

    Private Sub optDefaultComputerName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultComputerName.CheckedChanged
        txtCustomComputerName.Enabled = False
    End Sub

#End Region

#Region " optCustomComputerName_CheckedChanged "

    Private Sub optCustomComputerName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomComputerName.CheckedChanged
        txtCustomComputerName.Enabled = True
    End Sub

#End Region

#Region " optCustomUserName_Enter "

    Private Sub optCustomUserName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomUserName.Enter
        RaiseEvent ShowHint(sHintoptCustomUserName)
    End Sub

#End Region

#Region " optDefaultComputerName_Enter "

    Private Sub optDefaultComputerName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultComputerName.Enter
        RaiseEvent ShowHint(sHintoptDefaultComputerName)
    End Sub

#End Region

#Region " optCustomComputerName_Enter "

    Private Sub optCustomComputerName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomComputerName.Enter
        RaiseEvent ShowHint(sHintoptCustomComputerName)
    End Sub

#End Region

#Region " optDefaultUserName_Enter "

    Private Sub optDefaultUserName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultUserName.Enter
        RaiseEvent ShowHint(sHintoptDefaultUserName)
    End Sub

#End Region

#Region " optDefaultUserName_Validated "

    ''' <summary>
    ''' Leaving the radio after validation shows its hint again, the same text as on Enter.
    ''' </summary>
    Private Sub optDefaultUserName_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultUserName.Validated
        RaiseEvent ShowHint(sHintoptDefaultUserName)
    End Sub

#End Region

#Region " OnLoad "

    ''' <summary>
    ''' On Error Resume Next lets a failure while applying fonts pass, so the pane still loads.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        SetControlFont(txtCustomUser, g_dteMain)
        SetControlFont(txtCustomComputerName, g_dteMain)

    End Sub

#End Region

#Region " Delayed hint variables "

    ''' <summary>
    ''' Declared WithEvents so the Elapsed handler is bound. It is created on first use in
    ''' SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Holds the hint most recently scheduled. New requests are compared with it, so repeated moves
    ''' over one control do not restart the timer. An empty value shows the generic prompt.
    ''' </summary>
    Private sDelayedHint As String
    Private sHinttxtCustomComputerName As String
    Private sHinttxtCustomUser As String
    Private sHintoptCustomUserName As String
    Private sHintoptDefaultComputerName As String
    Private sHintoptCustomComputerName As String
    Private sHintoptDefaultUserName As String

#End Region

#Region " SetHintVariables "

    ''' <summary>
    ''' Must run before any hint is raised, since the fields are Nothing until then; Me_Load calls
    ''' it first.
    ''' </summary>
    Private Sub SetHintVariables()

        sHinttxtCustomComputerName = "Enter here a custom value for the {ComputerName} standard parameter."
        sHinttxtCustomUser = "Enter here a custom value for the {UserName} standard parameter."
        sHintoptCustomUserName = "Check this option to provide a custom value for the {UserName} standard parameter."
        sHintoptDefaultComputerName = "Use this option if you want the {ComputerName} standard parameter to return the local computer name."
        sHintoptCustomComputerName = "Check this option to provide a custom value for the {ComputerName} standard parameter."
        sHintoptDefaultUserName = "Use this option if you want the {UserName} standard parameter to return the currently Windows logged-in user name."

    End Sub

#End Region

#Region " txtCustomComputerName_MouseMove "

    Private Sub txtCustomComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCustomComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCustomComputerName)
    End Sub

#End Region

#Region " txtCustomUser_MouseMove "

    Private Sub txtCustomUser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCustomUser.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCustomUser)
    End Sub

#End Region

#Region " optCustomUserName_MouseMove "

    Private Sub optCustomUserName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optCustomUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptCustomUserName)
    End Sub

#End Region

#Region " optDefaultComputerName_MouseMove "

    Private Sub optDefaultComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDefaultComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDefaultComputerName)
    End Sub

#End Region

#Region " optCustomComputerName_MouseMove "

    Private Sub optCustomComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optCustomComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptCustomComputerName)
    End Sub

#End Region

#Region " optDefaultUserName_MouseMove "

    Private Sub optDefaultUserName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDefaultUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDefaultUserName)
    End Sub

#End Region

#Region " ClearDescription "


    ''' <summary>
    ''' Schedules an empty hint, which the Elapsed handler turns into the generic prompt. Passing
    ''' -1,-1 forces ShowDescription to return True.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

#End Region

#Region " SetDelayedHint "

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Or evaluates both operands, so ShowDescription runs on every call and keeps its last
        ' position current. Because the inner test repeats the second half, the timer restarts
        ' only when the hint text changes. For example, moving from txtCustomUser onto the pane at
        ' (10,20) changes the hint to "" and restarts the timer; further moves over the pane leave
        ' it running.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint

                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    ' Interval is in milliseconds, so the hint appears half a second after the
                    ' last change.
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If

                ' Stop followed by Start restarts the countdown, so a quick sweep across several
                ' controls shows only the hint of the last one.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If

        End If

    End Sub

#End Region

#Region " oTmrDelayedHint_Elapsed "

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on its SynchronizingObject's thread, here the pane's,
    ''' so ShowHint handlers run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping makes the timer fire once; otherwise AutoReset would raise Elapsed every 500
        ' ms.
        oTmrDelayedHint.Stop()

        ' An empty hint means the pointer is over the pane itself, so the generic prompt is shown
        ' instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

#End Region

#Region " ShowDescription "

    ''' <summary>
    ''' The Static locals keep the last position between calls and are shared by every control that
    ''' calls in, though each control reports its own coordinates. (-1,-1) returns True without
    ''' recording anything. A repeat of the last position, for example (10,20) twice, returns False.
    ''' The statics start at 0, so a first move reported at (0,0) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        Dim bResult As Boolean

        If X = -1 And Y = -1 Then
            'force the description to appear
            bResult = True
        ElseIf iLastX = X And iLastY = Y Then
            'Invalid MouseMove event, try later
            bResult = False
        Else
            'First time MouseMove fired => this is the real one
            iLastX = X
            iLastY = Y
            bResult = True
        End If

        Return bResult
    End Function

#End Region

#Region " ctlPane_General_ID_Layout "

    ''' <summary>
    ''' Runs on every layout pass, so each text box stays just right of its radio even when the
    ''' radio's width changes.
    ''' </summary>
    Private Sub ctlPane_General_ID_Layout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        'sets the txtCustomUser to the right of the OtionRadio
        txtCustomUser.Left = optCustomUserName.Left + optCustomUserName.Width
        txtCustomComputerName.Left = optCustomComputerName.Left + optCustomComputerName.Width
    End Sub

#End Region

#Region " Me_MouseMove "

    ''' <summary>
    ''' Only moves over the pane background reach here, since child controls receive their own
    ''' MouseMove. They schedule the generic prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

#Region " Me_Load "

    ''' <summary>
    ''' SetHintVariables runs first so hint text exists. sDelayedHint then differs from "", so
    ''' ClearDescription starts the timer and the generic prompt appears after 500 ms.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        Call SetHintVariables()
        Call ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops and releases the timer so Elapsed cannot fire against a disposed pane.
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
