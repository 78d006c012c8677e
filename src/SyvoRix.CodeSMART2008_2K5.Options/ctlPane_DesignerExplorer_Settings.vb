' Edits four Designer Explorer display options, stored as 1 or 0 under the "DesignerExplorer" key
' of the per-user settings store, and sends explanatory text to a hint area through the ShowHint
' event. InitOptions loads the checkboxes and snapshots their values. SaveOptions writes all four
' back and compares them with that snapshot, so InitOptions must run first and SettingsChanged is
' read after saving. Without InitOptions the snapshot is all False, and any checked box would
' count as a change. Each checkbox's MouseMove queues its hint, the pane background queues an
' empty one, and a 500 ms timer raises the result.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Friend Class ctlPane_DesignerExplorer_Settings

    Private Const S_REG_KEY = "DesignerExplorer"

    ''' <summary>
    ''' Only SaveOptions writes this, and only ever to True, so after one save that differs from the
    ''' loaded values the pane keeps reporting changes.
    ''' </summary>
    Private m_bChanges As Boolean = False

    ''' <summary>
    ''' These hold the values loaded by InitOptions. SaveOptions compares against them and does not
    ''' refresh them.
    ''' </summary>
    Private m_bEmph As Boolean
    Private m_bShow As Boolean
    Private m_bShowType As Boolean
    Private m_bSWF As Boolean

    Public Event ShowHint(ByVal HintMsg As String)

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bChanges
        End Get
    End Property

    Public Sub InitOptions()

        ' A missing setting defaults to 1, so every option starts checked. Any nonzero stored
        ' value counts as checked.
        Me.chkEmphasizeControls.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "BoldControls", 1)) <> 0
        m_bEmph = Me.chkEmphasizeControls.Checked
        Me.chkShowTree.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowTextName", 1)) <> 0
        m_bShow = Me.chkShowTree.Checked
        Me.chkShowType.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowType", 1)) <> 0
        m_bShowType = Me.chkShowType.Checked
        Me.chkDoNot.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShortFormForSystemWindowForms", 1)) <> 0
        m_bSWF = Me.chkDoNot.Checked
        ' chkDoNot is enabled only while chkShowType is checked. Its checked value is kept, and
        ' still saved, while it is disabled.
        Me.chkDoNot.Enabled = Me.chkShowType.Checked
    End Sub

    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            ' All four values are written on every save, changed or not.
            .SaveSetting(S_REG_KEY, "BoldControls", IIf(Me.chkEmphasizeControls.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowTextName", IIf(Me.chkShowTree.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowType", IIf(Me.chkShowType.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShortFormForSystemWindowForms", IIf(Me.chkDoNot.Checked, 1, 0))
        End With

        ' The empty Then branch means a mismatch in at least one box sets the flag. For example, a
        ' box loaded checked and now unchecked gives True against False.
        If m_bEmph = Me.chkEmphasizeControls.Checked _
            AndAlso m_bShow = Me.chkShowTree.Checked _
            AndAlso m_bShowType = Me.chkShowType.Checked _
            AndAlso m_bSWF = Me.chkDoNot.Checked Then
        Else
            m_bChanges = True
        End If
    End Sub

    Private Sub chkEmphasizeControls_Enter( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles chkEmphasizeControls.Enter
        RaiseEvent ShowHint(sHintchkEmphasizeControls)
    End Sub

    Private Sub chkShowTree_Enter( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles chkShowTree.Enter
        RaiseEvent ShowHint(sHintchkShowTree)
    End Sub

    Private Sub chkShowType_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles chkShowType.Click
        ' This keeps chkDoNot's enabled state in step with chkShowType, matching the state
        ' InitOptions set up.
        Me.chkDoNot.Enabled = Me.chkShowType.Checked
    End Sub

    Private Sub chkShowType_Enter( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles chkShowType.Enter
        RaiseEvent ShowHint(sHintchkShowType)
    End Sub

    Private Sub chkDoNot_Enter( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles chkDoNot.Enter
        RaiseEvent ShowHint(sHintchkDoNot)
    End Sub

    ''' <summary>
    ''' SynchronizingObject is the pane, so Elapsed, and the ShowHint it raises, run on the
    ''' UI thread.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintchkEmphasizeControls As String
    Private sHintchkShowTree As String
    Private sHintchkShowType As String
    Private sHintchkDoNot As String

    Private Sub SetHintVariables()
        sHintchkEmphasizeControls = _
            "Check this if you want to emphasize nodes corresponding to controls that have the TabStop property set to True."
        sHintchkShowTree = _
            "Check / uncheck this if you want to see control nodes like " & _
            "'Control Text [Control Name] or in 'Control Name [Control Text]' format."
        sHintchkShowType = _
            "Check this if you want to add the control's type to the corresponding tree node."
        sHintchkDoNot = _
            "Check this if you want to hide 'System.Windows.Forms' from the type name."

    End Sub

    Private Sub chkEmphasizeControls_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles chkEmphasizeControls.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEmphasizeControls)
    End Sub

    Private Sub chkShowTree_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles chkShowTree.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowTree)
    End Sub

    Private Sub chkDoNot_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles chkDoNot.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDoNot)
    End Sub

    Private Sub chkShowType_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles chkShowType.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowType)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' ShowDescription runs first and stores changed coordinates, which are relative to
        ' whichever control raised MouseMove. Only an unmoved pointer with an unchanged hint
        ' leaves here.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' VB string equality treats Nothing as "", so clearing before any hint was set is let
        ' through explicitly and creates the timer.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' Example: entering chkShowTree at (4, 7) stores its hint and restarts the timer. Moving
        ' on to (5, 7) over the same box exits at the equality check above, so the hint shows 500
        ' ms after the text last changed, not after the pointer stops.
        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop before Start resets the countdown, so a quick pass over several checkboxes shows
        ' only the last one reached.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping turns the auto-repeating timer into a one-shot. sDelayedHint is assigned before
        ' the timer is first started, so it is not Nothing here.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private m_iLastX As Integer

    Private m_iLastY As Integer

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' The stored position starts at (0, 0), so a first event exactly there counts as unmoved
        ' and returns False.
        If (X = -1) And (Y = -1) Then
            ShowDescription = True
        ElseIf (X = m_iLastX) And (Y = m_iLastY) Then
            ShowDescription = False
        Else
            m_iLastX = X
            m_iLastY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles Me.MouseMove

        ' Each checkbox handles its own MouseMove, so this fires over the background only, and
        ' leaving a box brings back the default message after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ' This runs after the hint strings are set. The empty hint makes the default message
        ' appear 500 ms after the pane loads.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles MyBase.Disposed
        ' Stopping the timer first keeps an Elapsed event from being marshalled to a disposed
        ' pane.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
