' Loads AutoText preferences from the per-user settings store into check boxes, a checked list and
' two modifier combos, and writes them back in the same shape when SaveOptions is called.
' InitOptions and SaveOptions share one mapping of setting names to controls, and the thirteen
' chkKeys items are addressed only by position. When focus enters a control, ShowHint is raised at
' once with that control's text. Mouse movement instead goes through SetDelayedHint, which
' restarts a half-second timer only when the hint text changes; the timer's Elapsed handler then
' raises ShowHint with the stored text, or with a generic prompt when that text is empty.
Imports System.Timers
Imports SolvaRen

Partial Friend Class ctlPane_CodingTools_AutoText
    Inherits UserControl

    Public Event RestartInfoChanged(ByVal NeedRestart As Boolean)
    Private WithEvents oTmrDelayedHint As Timers.Timer

    ''' <summary>
    ''' Section for the top-level switches; the per-key options live in the AutoText\SpaceKey,
    ''' AutoText\EnterKey and AutoText\AutoTextKeys sections, which are written out literally below.
    ''' </summary>
    Private Const S_REG_KEY As String = "AutoText"
    ''' <summary>
    ''' Cleared after loading and after saving, and set by edits to the Space and Enter check boxes
    ''' and their combos.
    ''' </summary>
    Private m_IsDirty As Boolean
    Private m_bCanRaise As Boolean
    ''' <summary>
    ''' Hint text currently scheduled by SetDelayedHint. It is Nothing until the first call, and an
    ''' empty string stands for the generic prompt.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' Filled by SetHintVariables on Load; each text is shared by one control's Enter handler and
    ''' its MouseMove handler.
    ''' </summary>
    Private sHintchkAutoText As String
    Private sHintchkSpace As String
    Private sHintchkEnter As String
    Private sHintcmbSpace As String
    Private sHintcmbEnter As String
    Private sHintchkKeys As String
    Private sHintchkEnableInComments As String

    Public Event ShowHint(ByVal HintMsg As String)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each setting is read with a default that applies when it is absent: Up and Down start
    ''' unchecked, the other eleven trigger keys start checked, and AllowInComments starts off.
    ''' </summary>
    Public Sub InitOptions()
        m_bCanRaise = False

        With g_oAppSettings_HKCU

            'setting "enable the autotext"

            chkAutoText.Checked = CInt(.GetSetting(S_REG_KEY, "EnableAutoText", 1)) <> 0
            chkSpace.Checked = CInt(.GetSetting(S_REG_KEY, "EnableSpaceKey", 1)) <> 0
            ' The modifier choice is stored as the combo's text, defaulting to No Modifier, and
            ' SaveOptions writes Text back the same way.
            cmbSpace.Text = CStr(.GetSetting("AutoText\SpaceKey", "SpaceWith", "No Modifier"))

            chkEnter.Checked = CInt(.GetSetting(S_REG_KEY, "EnableEnterKey", 1)) <> 0
            cmbEnter.Text = CStr(.GetSetting("AutoText\EnterKey", "EnterWith", "No Modifier"))

            ' Indexes 0 to 12 must stay matched to the same names in SaveOptions and to the item
            ' order of the list, because items are addressed only by position.
            chkKeys.SetItemChecked(0, CBool(.GetSetting("AutoText\AutoTextKeys", "Up", 0)))
            chkKeys.SetItemChecked(1, CBool(.GetSetting("AutoText\AutoTextKeys", "Down", 0)))

            chkKeys.SetItemChecked(2, CBool(.GetSetting("AutoText\AutoTextKeys", "Period", 1)))
            chkKeys.SetItemChecked(3, CBool(.GetSetting("AutoText\AutoTextKeys", "Comma", 1)))

            chkKeys.SetItemChecked(4, CBool(.GetSetting("AutoText\AutoTextKeys", "RoundBracketOpen", 1)))
            chkKeys.SetItemChecked(5, CBool(.GetSetting("AutoText\AutoTextKeys", "RoundBracketClose", 1)))

            chkKeys.SetItemChecked(6, CBool(.GetSetting("AutoText\AutoTextKeys", "SquareBracketOpen", 1)))
            chkKeys.SetItemChecked(7, CBool(.GetSetting("AutoText\AutoTextKeys", "SquareBracketClose", 1)))

            chkKeys.SetItemChecked(8, CBool(.GetSetting("AutoText\AutoTextKeys", "Plus", 1)))
            chkKeys.SetItemChecked(9, CBool(.GetSetting("AutoText\AutoTextKeys", "Minus", 1)))
            chkKeys.SetItemChecked(10, CBool(.GetSetting("AutoText\AutoTextKeys", "Multiply", 1)))
            chkKeys.SetItemChecked(11, CBool(.GetSetting("AutoText\AutoTextKeys", "Slash", 1)))
            chkKeys.SetItemChecked(12, CBool(.GetSetting("AutoText\AutoTextKeys", "Backslash", 1)))

            chkEnableInComments.Checked = CInt(.GetSetting(S_REG_KEY, "AllowInComments", 0)) <> 0

        End With

        ' Assigning Checked above can fire the CheckedChanged handlers, which mark the pane dirty,
        ' so the flag is reset only after every control is filled.
        m_IsDirty = False
        m_bCanRaise = True
    End Sub

    Public Sub SaveOptions()

        With g_oAppSettings_HKCU

            ' Booleans are stored as 1 or 0, which InitOptions reads back through CInt(...) <> 0
            ' or CBool.
            .SaveSetting(S_REG_KEY, "EnableAutoText", IIf(chkAutoText.Checked, 1, 0))

            'spacekey
            .SaveSetting(S_REG_KEY, "EnableSpaceKey", IIf(chkSpace.Checked, 1, 0))
            .SaveSetting("AutoText\SpaceKey", "SpaceWith", cmbSpace.Text)

            'enter key
            .SaveSetting(S_REG_KEY, "EnableEnterKey", IIf(chkEnter.Checked, 1, 0))
            .SaveSetting("AutoText\EnterKey", "EnterWith", cmbEnter.Text)

            'autotext keys

            .SaveSetting("AutoText\AutoTextKeys", "Up", IIf(chkKeys.GetItemChecked(0), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Down", IIf(chkKeys.GetItemChecked(1), 1, 0))

            .SaveSetting("AutoText\AutoTextKeys", "Period", IIf(chkKeys.GetItemChecked(2), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Comma", IIf(chkKeys.GetItemChecked(3), 1, 0))

            .SaveSetting("AutoText\AutoTextKeys", "RoundBracketOpen", IIf(chkKeys.GetItemChecked(4), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "RoundBracketClose", IIf(chkKeys.GetItemChecked(5), 1, 0))

            .SaveSetting("AutoText\AutoTextKeys", "SquareBracketOpen", IIf(chkKeys.GetItemChecked(6), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "SquareBracketClose", IIf(chkKeys.GetItemChecked(7), 1, 0))

            .SaveSetting("AutoText\AutoTextKeys", "Plus", IIf(chkKeys.GetItemChecked(8), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Minus", IIf(chkKeys.GetItemChecked(9), 1, 0))

            .SaveSetting("AutoText\AutoTextKeys", "Multiply", IIf(chkKeys.GetItemChecked(10), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Slash", IIf(chkKeys.GetItemChecked(11), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Backslash", IIf(chkKeys.GetItemChecked(12), 1, 0))

            .SaveSetting(S_REG_KEY, "AllowInComments", IIf(chkEnableInComments.Checked, 1, 0))

        End With

        m_IsDirty = False
    End Sub

    Public Sub NeedMessage()

    End Sub

    Private Sub chkAutoText_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkAutoText.CheckedChanged
        ' The master switch enables or disables every other setting at once, and each combo
        ' also follows its own trigger key.
        chkKeys.Enabled = chkAutoText.Checked
        chkEnableInComments.Enabled = chkAutoText.Checked
        chkSpace.Enabled = chkAutoText.Checked
        chkEnter.Enabled = chkAutoText.Checked
        cmbSpace.Enabled = chkAutoText.Checked AndAlso chkSpace.Checked
        cmbEnter.Enabled = chkAutoText.Checked AndAlso chkEnter.Checked
    End Sub

    ''' <summary>
    ''' Toggling a trigger key enables its modifier combo and marks the pane dirty; the Enter key
    ''' handler below works the same way.
    ''' </summary>
    Private Sub chkSpace_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkSpace.CheckedChanged
        cmbSpace.Enabled = chkSpace.Checked
        m_IsDirty = True
    End Sub

    Private Sub chkEnter_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkEnter.CheckedChanged
        cmbEnter.Enabled = chkEnter.Checked
        m_IsDirty = True
    End Sub

    Private Sub cmbSpace_SelectedValueChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmbSpace.SelectedValueChanged
        m_IsDirty = True
    End Sub

    Private Sub cmbEnter_SelectedValueChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmbEnter.SelectedValueChanged
        m_IsDirty = True
    End Sub

    ''' <summary>
    ''' Keyboard focus shows the hint at once with no timer delay, unlike the MouseMove handlers
    ''' further down.
    ''' </summary>
    Private Sub chkAutoText_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkAutoText.Enter
        RaiseEvent ShowHint(sHintchkAutoText)
    End Sub
    Private Sub chkSpace_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkSpace.Enter
        RaiseEvent ShowHint(sHintchkSpace)
    End Sub
    Private Sub chkEnter_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnter.Enter
        RaiseEvent ShowHint(sHintchkEnter)
    End Sub
    Private Sub cmbSpace_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSpace.Enter
        RaiseEvent ShowHint(sHintcmbSpace)
    End Sub
    Private Sub cmbEnter_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEnter.Enter
        RaiseEvent ShowHint(sHintcmbEnter)
    End Sub
    Private Sub chkKeys_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkKeys.Enter
        RaiseEvent ShowHint(sHintchkKeys)
    End Sub
    Private Sub chkEnableInComments_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableInComments.Enter
        RaiseEvent ShowHint(sHintchkEnableInComments)
    End Sub
    Private Sub SetHintVariables()
        sHintchkAutoText = "Check this option in order to turn on the AutoText feature."
        sHintchkSpace = "Check to enable Space as a trigger key for the AutoText."
        sHintchkEnter = "Check this to enable Enter as a trigger key for the AutoText."
        sHintcmbSpace = "Specify whether 'Space' should be considered a trigger key" & _
                        " only in combination with Ctrl or Shift keys."
        sHintcmbEnter = "Specify whether 'Enter' should be considered a trigger key" & _
                        " only in combination with 'Ctrl' or 'Shift'."
        sHintchkKeys = "Use this list to select other keys that can be used as AutoText triggers."
        sHintchkEnableInComments = "Check this option in order to make AutoText available inside comment blocks."
    End Sub

    ''' <summary>
    ''' Mouse movement goes through SetDelayedHint, passing coordinates relative to the control
    ''' under the mouse.
    ''' </summary>
    Private Sub chkAutoText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoText.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAutoText)
    End Sub
    Private Sub chkSpace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSpace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSpace)
    End Sub
    Private Sub chkEnter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnter.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnter)
    End Sub
    Private Sub cmbSpace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbSpace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbSpace)
    End Sub
    Private Sub cmbEnter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbEnter.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbEnter)
    End Sub
    Private Sub chkKeys_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkKeys.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkKeys)
    End Sub
    Private Sub chkEnableInComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableInComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableInComments)
    End Sub

#Region "ToolTip"

    ''' <summary>
    ''' An empty hint makes the timer later show the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription sits left of AndAlso, so it runs and records the coordinates on every
        ' call. The exit skips work only when the mouse has not moved and the hint is unchanged.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' The Is Nothing test matters because VB treats Nothing and "" as equal in string
        ' comparison. Example: on Load sDelayedHint is Nothing and sHint is "", so the first test
        ' is False and the second True; "" is stored and the timer starts.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then

            sDelayedHint = sHint

            'set delayed hint with descr. from here

            If oTmrDelayedHint Is Nothing Then
                ' Created on the first hint request and reused until the pane is disposed.
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500 '0.5 second
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start restarts the 500 ms countdown, so a hint appears only after its text
            ' stops changing. Example: entering chkSpace at (5,3) stores its hint and starts the
            ' timer; moving to (6,3) on the same control keeps the text equal, and the running
            ' countdown is left alone.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this and the ShowHint handlers run on the UI
    ''' thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        Dim oTmr As Timers.Timer
        oTmr = oTmrDelayedHint
        ' Stopping makes each restart yield a single hint, since a System.Timers.Timer repeats by
        ' default.
        oTmr.Stop()

        ' Empty text means the mouse is over no setting or the pane has just loaded, so the
        ' generic prompt is shown.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' Last recorded mouse position, shared across all controls. The same offsets on two different
    ''' controls count as no movement, but SetDelayedHint still proceeds when the hint text differs.
    ''' </summary>
    Private m_X As Integer
    Private m_Y As Integer
    ''' <summary>
    ''' Returns true if the control should display a description in the current mouse (X,Y) coordinates 
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' (-1,-1) forces a description without recording coordinates, so the next real position is
        ' still compared against the previous one.
        If (X = -1 And Y = -1) Then
            ShowDescription = True
        ElseIf (m_X = X And m_Y = Y) Then
            ShowDescription = False
        Else
            m_X = X : m_Y = Y
            ShowDescription = True
        End If

    End Function

#End Region

    ''' <summary>
    ''' Movement over the pane's own background, outside any setting, clears the hint so the generic
    ''' prompt appears after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer keeps Elapsed from firing against the disposed pane.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' The hint texts must be set before ClearDescription and before any Enter or MouseMove
        ' handler raises them.
        SetHintVariables()

        ClearDescription(-1, -1)
    End Sub

End Class
