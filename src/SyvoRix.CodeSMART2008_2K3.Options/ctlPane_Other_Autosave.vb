' Options pane for the AutoSave feature: a checkbox turns it on and a text box holds the save
' interval. The interval is kept in the range 1 to 120 and falls back to 5 when the entry is
' outside that range. Both values live in the AutoSave section of g_oAppSettings_HKCU, and the
' label and text box are enabled only while the checkbox is checked. Hovering a control queues its
' hint, and hovering the background queues an empty one. A 500 ms one-shot timer raises ShowHint
' with the queued hint, or with a default prompt when the hint is empty.
Option Strict On
Option Explicit On

Friend Class ctlPane_Other_Autosave

    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Event ShowHint(ByVal HintMsg As String)

    '//registry key for preferences
    Private Const S_REG_KEY As String = "AutoSave"

    Private sDelayedHint As String

    Private sHinttxtAutoSave As String
    Private sHintchkAutoSave As String

    Public Sub New()

        Me.InitializeComponent()

    End Sub

    Public Sub InitOptions(ByVal fAutoSave As Boolean, ByVal fAskForConfirmation As Boolean, ByVal iAutoSaveInterval As Long)

        ' Values are read from the settings store; the parameters passed in do not affect the
        ' result.
        Me.chkAutoSave.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 0)) <> 0
        ' The default interval is 5 when nothing is stored, and the value is shown exactly as
        ' stored, without range checks.
        Me.txtAutoSave.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Interval", 5))
        ' Matches the enabled state to the loaded checkbox value, because chkAutoSave_Click only
        ' runs on user clicks.
        Me.Label1.Enabled = Me.chkAutoSave.Checked
        Me.txtAutoSave.Enabled = Me.Label1.Enabled

    End Sub

    Public Sub SaveOptions()

        Dim iAutoSaveInterval As Integer = 0

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enabled", IIf(Me.chkAutoSave.Checked, 1, 0))

        ' Text that CInt cannot convert, such as "abc", becomes 0, which the range check then
        ' replaces.
        Try
            iAutoSaveInterval = CInt(Me.txtAutoSave.Text)
        Catch ex As Exception
            iAutoSaveInterval = 0
        End Try

        ' For example, "abc" becomes 0 and then 5, "150" becomes 5, and "30" stays 30.
        If iAutoSaveInterval <= 0 Or iAutoSaveInterval > 120 Then iAutoSaveInterval = 5

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Interval", CObj(iAutoSaveInterval))

    End Sub

    Public Function chkAutoSaveValue() As Long

        ' CInt(True) is -1 in VB, so negating it gives 1 for checked and 0 for unchecked.
        chkAutoSaveValue = -CInt(Me.chkAutoSave.Checked)

    End Function

    Public Function txtAutoSaveValue() As String

        txtAutoSaveValue = Me.txtAutoSave.Text

    End Function

    Private Sub UserControl_Initialize()


    End Sub

    Private Sub txtAutoSave_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoSave.Enter

        RaiseEvent ShowHint(sHinttxtAutoSave)

        ' Selecting all the text means typing replaces the old interval instead of adding to it.
        With Me.txtAutoSave
            .SelectionStart = 0
            .SelectionLength = .Text.Length
        End With

    End Sub

    Private Sub txtAutoSave_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoSave.Leave

        Dim iAutoSaveInterval As Integer = 0

        Try
            iAutoSaveInterval = CInt(Me.txtAutoSave.Text)
        Catch ex As Exception
            iAutoSaveInterval = 0
        End Try

        ' Only out-of-range or unparsable entries are reset; valid text is left exactly as typed.
        If iAutoSaveInterval <= 0 Or iAutoSaveInterval > 120 Then
            Me.txtAutoSave.Text = "5"
        End If

    End Sub

    Private Sub chkAutoSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoSave.Click

        ' Keeps the interval controls editable only while AutoSave is checked.
        Me.Label1.Enabled = Me.chkAutoSave.Checked
        Me.txtAutoSave.Enabled = Me.Label1.Enabled

    End Sub

    Private Sub chkAutoSave_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoSave.Enter

        RaiseEvent ShowHint(sHintchkAutoSave)

    End Sub

    Private Sub SetHintVariables()

        sHinttxtAutoSave = "Provide the interval at which a save operation is performed for modified files."
        sHintchkAutoSave = "Check this option to enable the AutoSave feature."

    End Sub

    Private Sub txtAutoSave_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAutoSave.MouseMove

        SetDelayedHint(e.X, e.Y, sHinttxtAutoSave)

    End Sub

    Private Sub chkAutoSave_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoSave.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkAutoSave)

    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' A mouse event at the same position with the same hint as last time is ignored.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' StrComp treats Nothing as an empty string, so the Is Nothing test lets the first empty
        ' hint from Me_Load start the timer.
        If StrComp(sHint, sDelayedHint) <> 0 OrElse sDelayedHint Is Nothing Then

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then

                oTmrDelayedHint = New System.Timers.Timer
                ' Elapsed is marshalled onto this control's thread, so raising ShowHint can update
                ' UI.
                oTmrDelayedHint.SynchronizingObject = Me

                'set initial time to 500 ms
                oTmrDelayedHint.Interval = 500

            End If

            'stop the timer
            oTmrDelayedHint.Stop()

            'start the timer
            oTmrDelayedHint.Start()

        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' The timer repeats by default; stopping it here makes each queued hint fire once.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then

            RaiseEvent ShowHint(sDelayedHint)

            Exit Sub
        End If

        RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")

    End Sub

    ''' <summary>
    ''' Position from the previous mouse event; checkbox, text box and pane events all share it,
    ''' even though each event reports coordinates relative to its own control.
    ''' </summary>
    Private X_LastTime As Integer
    Private Y_LastTime As Integer

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' (-1, -1) always passes and is not recorded as the last position.
        If X = -1 And Y = -1 Then
            Return True

        ElseIf X = X_LastTime And Y = Y_LastTime Then
            Return False

        Else

            X_LastTime = X
            Y_LastTime = Y

            Return True

        End If

    End Function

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

        ' Queues an empty hint so the default prompt appears about 500 ms after the pane loads.
        ClearDescription(-1, -1)

    End Sub

End Class
