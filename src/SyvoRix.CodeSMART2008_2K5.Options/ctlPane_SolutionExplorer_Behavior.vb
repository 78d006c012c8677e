''' <summary>
''' An options pane that loads Solution Explorer settings from the per-user settings store into
''' check boxes, radio buttons and text boxes, and writes them back under the same "Solution
''' Explorer" key. The host calls InitOptions to fill the controls and SaveOptions to persist them,
''' and SaveOptions raises AutosyncChanged when the autosync box differs from the value loaded. Hint
''' text for each setting is sent out through ShowHint in two ways. A control gaining focus sends it
''' at once. Hovering over a control sends it through a single 500 ms timer that restarts whenever
''' the hovered hint changes, so the host receives only the hint that stays under the mouse.
''' </summary>
Friend Class ctlPane_SolutionExplorer_Behavior

    ''' <summary>
    ''' Raised immediately from the Enter handlers and from the timer's Elapsed handler after a
    ''' hover delay, so a host may get the same text from both paths.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
    Private Const S_REG_KEY As String = "Solution Explorer"
    Private bPreventReentrance_chkShowVarsEtc As Boolean

    ''' <summary>
    ''' GetCheckBoxData returns a CheckState, which converts to the Boolean Checked property as
    ''' Checked=True and Unchecked=False; the second argument is the value used when the key has
    ''' never been saved.
    ''' </summary>
    Public Sub InitOptions()
        With g_oAppSettings_HKCU
            Me.chkAssumeMethod.Checked = Me.GetCheckBoxData("EventImplHeuristic", CheckState.Checked)
            Me.chkEmphasizePublic.Checked = Me.GetCheckBoxData("Emphasize", CheckState.Checked)
            Me.radBoldPublic.Checked = Me.GetCheckBoxData("BoldPublic")
            ' The two radio buttons are set as exact opposites, so exactly one is selected even
            ' though only "BoldPublic" is stored.
            Me.radUseDistinct.Checked = Not Me.radBoldPublic.Checked
            Me.radBoldPublic.Enabled = Me.chkEmphasizePublic.Checked
            Me.radUseDistinct.Enabled = Me.chkEmphasizePublic.Checked
            ' Keeps the global in step with the stored choice as soon as the pane loads, without
            ' waiting for a save.
            g_bBoldMembers = Me.radBoldPublic.Checked

            Me.chkIncludeComments.Checked = Me.GetCheckBoxData("IncludeComments", CheckState.Checked)
            Me.chkDoubleClick.Checked = Me.GetCheckBoxData("OpenCodeWindow")
            Me.chkRefreshOnSave.Checked = Me.GetCheckBoxData("RefreshOnSave")

            Me.chkAutosyncCurrent.Checked = Me.GetCheckBoxData("AutosyncPI", CheckState.Checked)
            ' Remembers the autosync value as loaded so SaveOptions can tell whether the user
            ' changed it.
            Me.bAutoSyncWasChanged = Me.chkAutosyncCurrent.Checked

            Me.chkENable.Checked = Me.GetCheckBoxData("HLEnable", CheckState.Checked)
            ' The defaults of 5 and 2 match the fallback values the Leave handlers use for
            ' out-of-range input.
            Me.txtMaxPerType.Text = .GetSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, "HLMaxPerType", 5)
            Me.txtNrDays.Text = .GetSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, "HLNumberOfDays", 2)
            ' The label and text box for both highlight limits are enabled only while highlighting
            ' is on; chkENable_Click repeats this when the box is toggled.
            Me.lblMaximumNumber.Enabled = Me.chkENable.Checked
            Me.txtMaxPerType.Enabled = Me.chkENable.Checked
            Me.lblNumberOf.Enabled = Me.chkENable.Checked
            Me.txtNrDays.Enabled = Me.chkENable.Checked

            Me.chkShowMessage.Checked = Me.GetCheckBoxData("AskIfOpenWebItemFile", CheckState.Checked)
        End With

    End Sub

    ''' <summary>
    ''' Every Boolean goes through SetCheckBoxData as 1 or 0, while the two limits are saved as the
    ''' raw text-box text, which the Leave handlers will normally have reduced to an in-range
    ''' integer.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            Call Me.SetCheckBoxData("EventImplHeuristic", Me.chkAssumeMethod.Checked)
            Call Me.SetCheckBoxData("Emphasize", Me.chkEmphasizePublic.Checked)
            Call Me.SetCheckBoxData("BoldPublic", Me.radBoldPublic.Checked)
            Call Me.SetCheckBoxData("IncludeComments", Me.chkIncludeComments.Checked)
            Call Me.SetCheckBoxData("OpenCodeWindow", Me.chkDoubleClick.Checked)
            Call Me.SetCheckBoxData("RefreshOnSave", Me.chkRefreshOnSave.Checked)

            Call Me.SetCheckBoxData("AutosyncPI", Me.chkAutosyncCurrent.Checked)

            Call Me.SetCheckBoxData("HLEnable", Me.chkENable.Checked)
            .SaveSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, "HLMaxPerType", Me.txtMaxPerType.Text)
            .SaveSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, "HLNumberOfDays", Me.txtNrDays.Text)

            ' Compares against the value captured in InitOptions, so the event fires only when the
            ' saved autosync setting differs from what was loaded.
            If Me.chkAutosyncCurrent.Checked <> Me.bAutoSyncWasChanged Then
                 RaiseEvent AutosyncChanged()
            End If

            Call Me.SetCheckBoxData("AskIfOpenWebItemFile", Me.chkShowMessage.Checked)
        End With
    End Sub

    ''' <summary>
    ''' Any value the store treats as true, such as the 1 written by SetCheckBoxData, maps to
    ''' Checked, and 0 maps to Unchecked.
    ''' </summary>
    Private Function GetCheckBoxData(ByVal RegKey As String, Optional ByVal vDefault As CheckState = CheckState.Unchecked) As CheckState
        On Error Resume Next

        ' Starting at Checked means that if reading the setting fails under On Error Resume Next,
        ' the result stays Checked.
        GetCheckBoxData = CheckState.Checked
        With g_oAppSettings_HKCU
            If .GetSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, RegKey, vDefault) Then
                GetCheckBoxData = CheckState.Checked
            Else
                GetCheckBoxData = CheckState.Unchecked
            End If
        End With
    End Function
    ''' <summary>
    ''' Errors on writing are ignored, so a failed save leaves the previous stored value in place
    ''' without notice.
    ''' </summary>
    Private Sub SetCheckBoxData(ByVal RegKey As String, ByVal Value As Boolean)
        On Error Resume Next
        With g_oAppSettings_HKCU
            If Value Then
                .SaveSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, RegKey, CType(1, Object))
            Else
                .SaveSetting(ctlPane_SolutionExplorer_Behavior.S_REG_KEY, RegKey, CType(0, Object))
            End If
        End With
    End Sub
    Private Sub chkAutosyncCurrent_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutosyncCurrent.Enter
        RaiseEvent ShowHint(sHintchkAutosyncPI)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if wired up elsewhere; InitOptions sets the same
    ''' global directly.
    ''' </summary>
    Private Sub radBoldPublic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        g_bBoldMembers = Me.radBoldPublic.Checked
    End Sub

    Private Sub chkDoubleClick_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDoubleClick.Enter
        RaiseEvent ShowHint(sHintchkDoubleClick)
    End Sub

    Private Sub chkIncludeComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeComments.Enter
        RaiseEvent ShowHint(sHintchkIncludeComments)
    End Sub

    Private Sub radBoldPublic_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radBoldPublic.Enter
        RaiseEvent ShowHint(sHintradBoldPublic)
    End Sub

    Private Sub radUseDistinct_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radUseDistinct.Enter
        RaiseEvent ShowHint(sHintradUseDistinct)
    End Sub

    ''' <summary>
    ''' Mirrors the enabling rule from InitOptions so the two display styles can be chosen only
    ''' while emphasis is on.
    ''' </summary>
    Private Sub chkEmphasizePublic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmphasizePublic.Click
        Me.radBoldPublic.Enabled = Me.chkEmphasizePublic.Checked
        Me.radUseDistinct.Enabled = Me.chkEmphasizePublic.Checked
    End Sub

    Private Sub chkEmphasizePublic_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEmphasizePublic.Enter
        RaiseEvent ShowHint(sHintchkEmphasize)
    End Sub

    ''' <summary>
    ''' Created on first use in SetDelayedHint and reused after that; each Elapsed stops it, so it
    ''' fires once per restart.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Holds the hint the timer will send; Nothing before the first call, and an empty string
    ''' stands for the default prompt.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' The hint strings stay Nothing until SetHintVariables runs in the Load handler, so the Enter
    ''' and MouseMove handlers depend on Load having run.
    ''' </summary>
    Private sHintchkEmphasize As String
    Private sHintradBoldPublic As String
    Private sHintradUseDistinct As String
    Private sHintchkDoubleClick As String
    Private sHintchkIncludeComments As String
    Private sHintchkAutosyncPI As String
    Private sHintchkEnableHighlight As String
    Private sHinttxtMaxPerType As String
    Private sHinttxtNrDays As String
    Private sHintchkAssumeMethod As String
    Private sHintchkShowMessage As String

    ''' <summary>
    ''' Called once from Me_Load before any hint can be raised.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkAssumeMethod = "The standard event implementor definition pattern presumes that the first method's " & _
                               "parameter is 'object' and the second is of the 'System.Args' type or derived from it."
        sHintradBoldPublic = "With this option checked, public code element nodes will be displayed in the Code Explorer " & _
                            "tree with bold font."
        sHintchkEmphasize = "Check this option if you want to emphasize the public/friend code elements."
        sHintradUseDistinct = "Select this option in order to use different glyphs for public and friend code element nodes."
        sHintchkDoubleClick = "Check this option to always open the project item's code instead of its designer when double-clicking on " & _
                              "the corresponding tree node."
        sHintchkIncludeComments = "Check this option if you want CodeSMART to consider commented lines placed above members as " & _
                                "part of these members."
        sHintchkAutosyncPI = "Check this to make the Code Explorer always select the project item node corresponding " & _
                             "to the current code/designer window."
        sHintchkEnableHighlight = "Check this to enable highlighting the last, most used nodes."
        sHinttxtMaxPerType = "Enter here the maximum number of highlighted nodes per type."
        sHinttxtNrDays = "Enter here the how long eligible highlighted nodes will be kept(in days)."
        sHintchkShowMessage = "When expanding ASPX (or related) code behind file nodes, CodeSMART needs to open the file code " & _
                               "window in order to be able to display its content (this is a VS restriction)."
    End Sub
    Private Sub chkAssumeMethod_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAssumeMethod.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkAssumeMethod)
    End Sub

    Private Sub radBoldPublic_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radBoldPublic.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintradBoldPublic)
    End Sub

    Private Sub radUseDistinct_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radUseDistinct.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintradUseDistinct)
    End Sub

    Private Sub chkDoubleClick_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDoubleClick.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkDoubleClick)
    End Sub

    Private Sub chkIncludeComments_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkIncludeComments.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkIncludeComments)
    End Sub

    Private Sub chkEmphasizePublic_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEmphasizePublic.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkEmphasize)
    End Sub


    Private Sub chkAutosyncCurrent_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutosyncCurrent.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkAutosyncPI)
    End Sub

    ''' <summary>
    ''' Passes no hint, so after the delay the timer shows the general prompt instead of a setting's
    ''' explanation.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Coordinates come from each control's own MouseEventArgs, so they are relative to whichever
    ''' control raised the event.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Ignores repeated events at the same point for the same hint. A moved pointer still
        ' passes this test, but it restarts nothing unless the hint has changed.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' The Nothing test makes the first call start the timer even with an empty hint, for
        ' example the ClearDescription(-1, -1) call from Load.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then       'Restart the timer on label/hint change
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                ' The SynchronizingObject is the pane, so Elapsed runs on the UI thread and
                ' ShowHint raised from the timer reaches handlers there too.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stopping before starting resets the countdown. If the pointer moves from one check
            ' box to another within 500 ms, only the second hint is shown, 500 ms after the move.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Stopping first makes each restart produce a single ShowHint.
        On Error Resume Next
        oTmrDelayedHint.Stop()

        ' An empty hint, set by ClearDescription when the pointer is over the pane background,
        ' gives the general prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Last coordinates passed to ShowDescription; the (-1, -1) pair is never stored here.
    ''' </summary>
    Private iPrevX As Integer
    Private iPrevY As Integer
    ''' <summary>
    ''' Returns False only when the point equals the previous one. For example, (10, 4) after (10,
    ''' 4) gives False, while (11, 4) gives True and is recorded. (-1, -1) always gives True and
    ''' leaves the record unchanged.
    ''' </summary>
    Private Overloads Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If iPrevX = X And iPrevY = Y Then
                ShowDescription = False
            Else
                iPrevX = X
                iPrevY = Y
                ShowDescription = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Raised only from SaveOptions, when the saved autosync value differs from the one loaded in
    ''' InitOptions.
    ''' </summary>
    Public Event AutosyncChanged()

    ''' <summary>
    ''' Holds the current value of the autosync project item option, in order to check if it is changed.
    ''' </summary>
    Private bAutoSyncWasChanged As Boolean

    ''' <summary>
    ''' Chains each text box directly after its label and the trailing label after the text box. For
    ''' example, a label at Left 10 and Width 120 puts the text box at Left 130.
    ''' </summary>
    Private Sub ctlPane_SolutionExplorer_Behavior_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        Me.txtMaxPerType.Left = Me.lblMaximumNumber.Left + Me.lblMaximumNumber.Width
        Me.lblNodesIn.Left = Me.txtMaxPerType.Left + Me.txtMaxPerType.Width

        Me.txtNrDays.Left = Me.lblNumberOf.Left + Me.lblNumberOf.Width
        Me.lblDays1.Left = Me.txtNrDays.Left + Me.txtNrDays.Width
    End Sub

    ''' <summary>
    ''' Moving over the pane itself, outside any setting control, schedules the general prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Me.ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Hint strings must exist before ClearDescription and any Enter handler run. The (-1, -1) call
    ''' bypasses the coordinate check and starts the timer, so the general prompt appears 500 ms
    ''' after loading.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Me.SetHintVariables()
        Me.ClearDescription(-1, -1)
    End Sub

    Private Sub chkENable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkENable.Click
        Me.lblMaximumNumber.Enabled = Me.chkENable.Checked
        Me.txtMaxPerType.Enabled = Me.chkENable.Checked
        Me.lblNumberOf.Enabled = Me.chkENable.Checked
        Me.txtNrDays.Enabled = Me.chkENable.Checked
    End Sub

    Private Sub chkAssumeMethod_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAssumeMethod.Enter
        RaiseEvent ShowHint(sHintchkAssumeMethod)
    End Sub

    Private Sub chkENable_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkENable.Enter
        RaiseEvent ShowHint(sHintchkEnableHighlight)
    End Sub

    Private Sub chkENable_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkENable.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkEnableHighlight)
    End Sub

    ''' <summary>
    ''' Clicking a label moves focus to its text box, which also raises that box's hint through its
    ''' Enter handler.
    ''' </summary>
    Private Sub lblMaximumNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMaximumNumber.Click
        Me.txtMaxPerType.Focus()
    End Sub

    Private Sub lblNumberOf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNumberOf.Click
        Me.txtNrDays.Focus()
    End Sub

    Private Sub txtMaxPerType_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxPerType.Enter
        RaiseEvent ShowHint(sHinttxtMaxPerType)
    End Sub

    ''' <summary>
    ''' Input outside the range is reset to 5, not clamped to the nearest limit. For example, "20"
    ''' becomes "5", "abc" fails the conversion and becomes "5", and "7" stays "7".
    ''' </summary>
    Private Sub txtMaxPerType_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxPerType.Leave
        'Ensure entry is between 3 and 15 - Version 4.3 Beta 2 CODEBETA-160
        Dim i As Integer
        Try
            i = CType(Me.txtMaxPerType.Text, Integer)
            If i < 3 Or i > 15 Then
                i = 5
            End If
        Catch
            i = 5
        Finally
            ' Runs on both paths, so the box always ends up holding a normalized integer string
            ' before SaveOptions reads it.
            Me.txtMaxPerType.Text = i.ToString
        End Try
    End Sub

    Private Sub txtMaxPerType_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxPerType.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtMaxPerType)
    End Sub

    Private Sub txtNrDays_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNrDays.Enter
        RaiseEvent ShowHint(sHinttxtNrDays)
    End Sub

    ''' <summary>
    ''' As with txtMaxPerType, values outside the range are reset to the default of 2, not clamped.
    ''' For example, "45" and "0" both become "2", while "10" stays "10".
    ''' </summary>
    Private Sub txtNrDays_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNrDays.Leave
        'Ensure entry is between 2 and 30 - Version 4.3 Beta 2 CODEBETA-160
        Dim i As Integer
        Try
            i = CType(Me.txtNrDays.Text, Integer)
            If i < 2 Or i > 30 Then
                i = 2
            End If
        Catch
            i = 2
        Finally
            Me.txtNrDays.Text = i.ToString
        End Try
    End Sub

    Private Sub txtNrDays_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtNrDays.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtNrDays)
    End Sub

    Private Sub chkShowMessage_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowMessage.Enter
        RaiseEvent ShowHint(sHintchkShowMessage)
    End Sub

    Private Sub chkShowMessage_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowMessage.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkShowMessage)
    End Sub

End Class
