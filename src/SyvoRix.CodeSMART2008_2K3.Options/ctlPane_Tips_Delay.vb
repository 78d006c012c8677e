' Edits three Property Tips settings kept under one key of g_oAppSettings_HKCU: the show delay in
' milliseconds, the auto-close interval in seconds and a pixel neighbourhood. The host calls
' InitOptions to fill the text boxes and SaveOptions to write them back. In between, the
' focus-loss and validation handlers reset any out-of-range text to that setting's default.
' Entering a field or moving the mouse over it raises ShowHint with an explanation of that field.
' Mouse hints go through a 500 ms timer, so only the hint under a resting pointer is raised.
Option Strict Off
Option Explicit On
Imports SolvaRen

Friend Class ctlPane_Tips_Delay
	Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Registry subkey shared by every GetSetting and SaveSetting call in InitOptions and
    ''' SaveOptions.
    ''' </summary>
    Const S_REG_KEY As String = "PropertyTips"

    ''' <summary>
    ''' Carries the explanation for the field being entered or pointed at, or a generic prompt when
    ''' the pointer is over no field.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created lazily by SetDelayedHint on the first hint request and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Hint waiting for the timer to fire; it is Nothing until the first SetDelayedHint call, and
    ''' an empty string selects the generic prompt.
    ''' </summary>
    Private sDelayedHint As String
    Private sHinttxtDelay As String
    Private sHinttxtAutoClose As String
    Private sHinttxtPixels As String

    Public Sub InitOptions()
        ' The third arguments 250, 5 and 10 match the defaults that the focus handlers restore.
        txtDelay.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Delay", 250)
        txtAutoClose.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CloseInterval", 5)
        txtPixels.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Neighbourhood", 10)
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU

            ' Each value is written only when it is numeric and inside its range, so bad text
            ' leaves the stored value unchanged; e.g. a Delay of "2500" is over 2000 and skipped,
            ' while "1500" is saved exactly as typed.
            If IsNumeric(txtDelay.Text) AndAlso (Val(txtDelay.Text) >= 100 And Val(txtDelay.Text) <= 2000) Then _
                .SaveSetting(S_REG_KEY, "Delay", txtDelay.Text)
            If IsNumeric(txtAutoClose.Text) AndAlso (Val(txtAutoClose.Text) >= 0 And Val(txtAutoClose.Text) <= 60) Then _
                .SaveSetting(S_REG_KEY, "CloseInterval", txtAutoClose.Text)
            If IsNumeric(txtPixels.Text) AndAlso (Val(txtPixels.Text) >= 0 And Val(txtPixels.Text) <= 20) Then _
                .SaveSetting(S_REG_KEY, "Neighbourhood", txtPixels.Text)

        End With
    End Sub

    Private Sub txtAutoClose_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.LostFocus
        ' lNum starts at -1, so non-numeric text fails the 0-60 test and resets to "5". A CInt
        ' overflow such as "99999999999" goes to Catch instead. CInt rounds, so "12.6" passes as
        ' 13 but the box still shows "12.6".
        Dim lNum As Integer = -1

        Try
            If IsNumeric(txtAutoClose.Text) Then _
                lNum = CInt(txtAutoClose.Text)
        Catch
            txtAutoClose.Text = "5"
            Exit Sub
        End Try

        If lNum < 0 Or lNum > 60 Then _
            txtAutoClose.Text = "5"
    End Sub

    Private Sub txtPixels_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.Enter
        RaiseEvent ShowHint(sHinttxtPixels)
        With Me.txtPixels
            ' Selecting the whole text on entry lets typing replace the old value at once.
            .SelectionStart = 0
            .SelectionLength = Me.txtPixels.Text.Length
        End With
    End Sub

    Private Sub txtPixels_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.LostFocus
        ' Same rule as txtAutoClose_LostFocus, with range 0-20 and default "10".
        Dim lNum As Integer = -1

        Try
            If IsNumeric(txtPixels.Text) Then _
                lNum = CInt(txtPixels.Text)
        Catch
            txtPixels.Text = "10"
            Exit Sub
        End Try

        If lNum < 0 Or lNum > 20 Then _
            txtPixels.Text = "10"
    End Sub

    Private Sub txtDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.Enter
        RaiseEvent ShowHint(sHinttxtDelay)
        With Me.txtDelay
            .SelectionStart = 0
            .SelectionLength = Me.txtDelay.Text.Length
        End With
    End Sub

    Private Sub txtDelay_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.LostFocus
        ' lNum starts at 0 here, which is already below 100, so non-numeric text also resets to
        ' "250".
        Dim lNum As Integer

        Try
            If IsNumeric(txtDelay.Text) Then _
                lNum = CInt(txtDelay.Text)
        Catch
            txtDelay.Text = "250"
            Exit Sub
        End Try

        If lNum < 100 Or lNum > 2000 Then _
            txtDelay.Text = "250"
    End Sub

    Private Sub txtDelay_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.Validated
        ' Repeats the LostFocus check on Validated, so the range rule runs on either focus event.
        Dim lNum As Integer

        Try
            If IsNumeric(txtDelay.Text) Then _
                lNum = CInt(txtDelay.Text)
        Catch
            txtDelay.Text = "250"
            Exit Sub
        End Try

        If lNum < 100 Or lNum > 2000 Then _
            txtDelay.Text = "250"
    End Sub

    Private Sub txtAutoClose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.Enter
        RaiseEvent ShowHint(sHinttxtAutoClose)
        With Me.txtAutoClose
            .SelectionStart = 0
            .SelectionLength = Me.txtAutoClose.Text.Length
        End With
    End Sub

    Private Sub txtAutoClose_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.Validated
        Dim lNum As Integer

        Try
            If IsNumeric(txtAutoClose.Text) Then _
                lNum = CInt(txtAutoClose.Text)
        Catch
            txtAutoClose.Text = "5"
            Exit Sub
        End Try

        If lNum < 0 Or lNum > 60 Then _
            txtAutoClose.Text = "5"
    End Sub

    Private Sub txtPixels_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.Validated
        Dim lNum As Integer

        Try
            If IsNumeric(txtPixels.Text) Then _
                lNum = CInt(txtPixels.Text)
        Catch
            txtPixels.Text = "10"
            Exit Sub
        End Try

        If lNum < 0 Or lNum > 20 Then _
            txtPixels.Text = "10"
    End Sub

    Private Sub SetHintVariables()
        ' Must run before any Enter or MouseMove handler reads these strings; Me_Load calls it
        ' first.
        sHinttxtDelay = "Set the time interval before the Property Tips window is displayed. The value is expressed in milliseconds and must be in the range 100-2000. The default value is 250 ms."
        sHinttxtAutoClose = "Set the time interval before the Property Tips window is hidden. The value is expressed in seconds and must be in the range 0-60. The default value is 5 s."
        sHinttxtPixels = "XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX. The value is expressed in pixels and must be in the range 0-20. The default value is 10 pixels."
    End Sub

    Private Sub txtDelay_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDelay.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtDelay)
    End Sub

    Private Sub txtAutoClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAutoClose.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtAutoClose)
    End Sub

    Private Sub txtPixels_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPixels.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtPixels)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Used for pointer movement over the pane outside the text boxes; the empty hint makes the
        ' timer raise the generic prompt.
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Once a hint is stored, a different hint text replaces it and restarts the countdown, while a
    ''' repeat of the same text returns without touching the timer, whatever the position.
    ''' ShowDescription is always evaluated first, so every call records the latest position.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        'Verify Whether a hint should be displayed for this position
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        'In cases when SetDelayedHint is incidentally raised with the same value of sHint many times in a row,
        'the following tests would exclude these occurences. This would save unnecessary invocations
        'of oTmrDelayedHint_Elapsed
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            'Store the whole string to be shown in 500ms
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                ' The hint delay is fixed at 500 ms here and does not depend on the Delay setting
                ' edited in this pane.
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start restarts the countdown, so moving to another field within 500 ms
            ' cancels the first hint; e.g. reaching txtPixels 300 ms after txtDelay raises only
            ' the pixels hint, 500 ms after arriving.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on the UI thread because its SynchronizingObject is the
    ''' pane, so ShowHint handlers run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping first makes each countdown fire once; the timer runs again only when
        ' SetDelayedHint restarts it.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Last pointer position seen by ShowDescription, in the client coordinates of whichever
    ''' control raised the mouse event; both start at 0.
    ''' </summary>
    Private m_iLastX As Integer
    Private m_iLastY As Integer

    ''' <summary>
    ''' Returns False only when X,Y equal the last recorded point, e.g. a second move reported at
    ''' (5,7); otherwise it records the point and returns True. The pair (-1,-1) always returns True
    ''' and is not recorded.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf m_iLastX = X And m_iLastY = Y Then
            ShowDescription = False
        Else
            m_iLastX = X
            m_iLastY = Y
            ShowDescription = True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing the timer on teardown keeps Elapsed from raising ShowHint after
        ' the pane is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' (-1,-1) bypasses the position check, and with no hint stored yet this starts the timer,
        ' so the generic prompt appears 500 ms after load.
        ClearDescription(-1, -1)
    End Sub
End Class
