' Options pane that lets the user choose between default and custom values for the {UserName} and
' {ComputerName} standard parameters, stored under the "General" key of g_oAppSettings_HKCU.
' InitOptions fills the radio buttons and text boxes from stored settings, and SaveOptions writes
' them back. While the pane is shown, focusing a setting raises ShowHint at once. Hovering over a
' setting raises it after a 500 ms timer, through SetDelayedHint and ShowDescription. Hovering
' over the bare pane schedules a generic prompt instead.
Imports EnvDTE
Imports SolvaRen

Friend Class ctlPane_General_ID
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised with the text the host should show as an explanation of the setting under focus or
    ''' under the mouse.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created lazily by SetDelayedHint. Because it is WithEvents, its Elapsed handler attaches as
    ''' soon as it is assigned.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Const S_REG_KEY = "General"

    ''' <summary>
    ''' Hint waiting for the timer, or the last one scheduled. An empty string means the generic
    ''' prompt. It is Nothing until the first SetDelayedHint call.
    ''' </summary>
    Dim sDelayedHint As String

    ''' <summary>
    ''' Filled by SetHintVariables during Load. Until then they are Nothing.
    ''' </summary>
    Dim sHinttxtCustomComputerName As String
    Dim sHinttxtCustomUser As String
    Dim sHintoptCustomUserName As String
    Dim sHintoptDefaultComputerName As String
    Dim sHintoptCustomComputerName As String
    Dim sHintoptDefaultUserName As String

#Region " Form events "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub txtCustomComputerName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustomComputerName.Enter
        RaiseEvent ShowHint(sHinttxtCustomComputerName)

        ' Selecting the whole text on entry lets typing replace the stored value outright.
        txtCustomComputerName.SelectionStart = 0
        txtCustomComputerName.SelectionLength = txtCustomComputerName.Text.Length

    End Sub

    Private Sub txtCustomUser_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustomUser.Enter
        RaiseEvent ShowHint(sHinttxtCustomUser)

        txtCustomUser.SelectionStart = 0
        txtCustomUser.SelectionLength = txtCustomUser.Text.Length

    End Sub

    ''' <summary>
    ''' Each radio pair enables its text box only while the custom option is checked.
    ''' </summary>
    Private Sub optDefaultUserName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultUserName.CheckedChanged
        txtCustomUser.Enabled = False
    End Sub

    Private Sub optCustomUserName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomUserName.CheckedChanged
        txtCustomUser.Enabled = True
    End Sub

    Private Sub optDefaultComputerName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultComputerName.CheckedChanged
        txtCustomComputerName.Enabled = False
    End Sub

    Private Sub optCustomComputerName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomComputerName.CheckedChanged
        txtCustomComputerName.Enabled = True
    End Sub

    Private Sub optCustomUserName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomUserName.Enter
        RaiseEvent ShowHint(sHintoptCustomUserName)
    End Sub

    Private Sub optDefaultComputerName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultComputerName.Enter
        RaiseEvent ShowHint(sHintoptDefaultComputerName)
    End Sub

    Private Sub optCustomComputerName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCustomComputerName.Enter
        RaiseEvent ShowHint(sHintoptCustomComputerName)
    End Sub

    Private Sub optDefaultUserName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultUserName.Enter
        RaiseEvent ShowHint(sHintoptDefaultUserName)
    End Sub

    ''' <summary>
    ''' Raises the default user name hint again once that option has validated.
    ''' </summary>
    Private Sub optDefaultUserName_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefaultUserName.Validated
        RaiseEvent ShowHint(sHintoptDefaultUserName)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        ' The base call raises Load, so Me_Load sets the hint texts before the fonts below are
        ' applied.
        MyBase.OnLoad(e)

        SetControlFont(txtCustomUser, g_dteMain)
        SetControlFont(txtCustomComputerName, g_dteMain)

    End Sub

    Private Sub SetHintVariables()
        sHinttxtCustomComputerName = "Enter here a custom value for the {ComputerName} standard parameter."
        sHinttxtCustomUser = "Enter here a custom value for the {UserName} standard parameter."
        sHintoptCustomUserName = "Check this option to provide a custom value for the {UserName} standard parameter."
        sHintoptDefaultComputerName = "Use this option if you want the {ComputerName} standard parameter to return the local computer name."
        sHintoptCustomComputerName = "Check this option to provide a custom value for the {ComputerName} standard parameter."
        sHintoptDefaultUserName = "Use this option if you want the {UserName} standard parameter to return the currently Windows logged-in user name."
    End Sub

    ''' <summary>
    ''' Mouse handlers pass coordinates relative to the hovered control, together with that
    ''' control's hint.
    ''' </summary>
    Private Sub txtCustomComputerName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCustomComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCustomComputerName)
    End Sub

    Private Sub txtCustomUser_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCustomUser.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtCustomUser)
    End Sub

    Private Sub optCustomUserName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optCustomUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptCustomUserName)
    End Sub

    Private Sub optDefaultComputerName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDefaultComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDefaultComputerName)
    End Sub

    Private Sub optCustomComputerName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optCustomComputerName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptCustomComputerName)
    End Sub

    Private Sub optDefaultUserName_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDefaultUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDefaultUserName)
    End Sub

    ''' <summary>
    ''' Schedules the empty hint, which the timer turns into the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription runs first on every call, so the stored position is always updated. The
        ' method stops when the mouse has not moved and the hint is unchanged.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' Moving within the same control keeps the same hint and returns here. The pending
        ' countdown is therefore not restarted, and the hint is not shown again.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        sDelayedHint = sHint

        ' SynchronizingObject makes Elapsed run on this control's UI thread, so ShowHint handlers
        ' run where the controls live.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop then Start restarts the 500 ms countdown, so only the last hint of a quick sweep
        ' across settings is shown.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping here makes the timer fire once per scheduled hint.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' Last mouse coordinates seen by ShowDescription. Both start at 0.
    ''' </summary>
    Dim iX As Integer
    Dim iY As Integer
    ''' <summary>
    ''' Returns False only when X,Y equal the stored position, and stores the new position
    ''' otherwise. For example, a move at (10,5) returns True, and a second move at (10,5) returns
    ''' False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' The pair (-1,-1) always counts as new and is not stored.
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

    ''' <summary>
    ''' Mouse over the pane itself, outside any setting, falls back to the generic prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Stops and releases the timer so no Elapsed fires after the control is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        ' The hint texts must exist before any delayed hint. The (-1,-1) call passes the position
        ' check, so 500 ms later the generic prompt is shown.
        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub
#End Region

#Region " Options handling "
    ''' <summary>
    ''' A missing flag reads as 0, which selects the default option. A missing text reads as the
    ''' current user or computer name.
    ''' </summary>
    Public Sub InitOptions()
        Dim sDefaultBuild As String = ""
        Dim oUtils As New SyvoRix.Utility.Utils

        With g_oAppSettings_HKCU
            optDefaultUserName.Checked = Not CBool(.GetSetting(S_REG_KEY, "CustomUserName", 0))
            optCustomUserName.Checked = Not optDefaultUserName.Checked
            txtCustomUser.Text = .GetSetting(S_REG_KEY, "UserName", oUtils.GetUserName)
            ' Enabled is set directly because assigning Checked raises CheckedChanged only when
            ' the value actually changes.
            txtCustomUser.Enabled = optCustomUserName.Checked
            optDefaultComputerName.Checked = Not CBool(.GetSetting(S_REG_KEY, "CustomComputerName", 0))
            optCustomComputerName.Checked = Not optDefaultComputerName.Checked
            txtCustomComputerName.Text = .GetSetting(S_REG_KEY, "ComputerName", oUtils.GetComputerName)
            txtCustomComputerName.Enabled = optCustomComputerName.Checked
        End With

    End Sub

    ''' <summary>
    ''' Flags are stored as 1 or 0 to match the 0 default read by InitOptions.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "CustomUserName", IIf(optCustomUserName.Checked, 1, 0))
            ' The text is saved even when the default option is checked, so a custom value
            ' survives for later.
            .SaveSetting(S_REG_KEY, "UserName", txtCustomUser.Text)
            .SaveSetting(S_REG_KEY, "CustomComputerName", IIf(optCustomComputerName.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ComputerName", txtCustomComputerName.Text)
        End With
    End Sub
#End Region

End Class
