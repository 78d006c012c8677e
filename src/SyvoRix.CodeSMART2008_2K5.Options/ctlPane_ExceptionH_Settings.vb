' Options pane for the automatic exception-handling insertion settings. InitOptions loads eight
' checkbox states from g_oAppSettings_HKCU under one key, SaveOptions writes them back as
' integers, and two master checkboxes enable or grey out the controls that depend on them. Hint
' text reaches the host through ShowHint: focus raises it at once, while mouse movement goes
' through SetDelayedHint, which uses ShowDescription to drop repeated same-position moves and a
' 500 ms timer to delay the hint. Load must fill the hint strings before any hint is shown, and
' Disposed stops and releases the timer.
#Region "Options"
Option Explicit On
#End Region

#Region "Imports"
Imports System.Timers
Imports VB = Microsoft.VisualBasic

#End Region

Friend Class ctlPane_ExceptionH_Settings

#Region "Constants"
	''' <summary>
	''' Subkey for every value read in InitOptions and written in SaveOptions; both methods must use
	''' the same value names for settings to round-trip.
	''' </summary>
	Private Const S_REG_KEY As String = "CodeAutomation\Error Handling"
#End Region

#Region "Events"
	''' <summary>
	''' Carries the text the host should display, both from focus (Enter) and from the delayed
	''' mouse-over timer.
	''' </summary>
	Public Event ShowHint(ByVal HintMsg As String)
#End Region

#Region "Methods"
	''' <summary>
	''' Each value defaults to 1, so a missing value reads back as checked. The handlers are then
	''' called directly because assigning Checked raises CheckedChanged only when the state actually
	''' changes, which would leave the enabled states stale. The handlers ignore sender and e, so
	''' passing Nothing is harmless.
	''' </summary>
	Public Sub InitOptions()
		With g_oAppSettings_HKCU

			chkEntryPoint.Checked = CBool(.GetSetting(S_REG_KEY, "InsertInEntryPointRoutines", 1))
			chkEventHandler.Checked = CBool(.GetSetting(S_REG_KEY, "EventHandler", 1))
			chkImplementor.Checked = CBool(.GetSetting(S_REG_KEY, "Implementors", 1))
			chkConstructors.Checked = CBool(.GetSetting(S_REG_KEY, "Constructors", 1))
			chkUseParentForEntryPoint.Checked = CBool(.GetSetting(S_REG_KEY, "EPUseParentScheme", 1))
			chkNonEntryPoint.Checked = CBool(.GetSetting(S_REG_KEY, "InsertInNonEntryPointRoutines", 1))
			chkUseParentForNonEntryPoint.Checked = CBool(.GetSetting(S_REG_KEY, "NEPUseParentScheme", 1))
			chkEnableComments.Checked = CBool(.GetSetting(S_REG_KEY, "InsertCSComments", 1))
		End With
		chkEntryPoint_CheckedChanged(Nothing, Nothing)
		chkNonEntryPoint_CheckedChanged(Nothing, Nothing)
	End Sub
	''' <summary>
	''' CInt(True) is -1 in Visual Basic, so stored values are -1 or 0. CBool(-1) in InitOptions
	''' reads back True.
	''' </summary>
	Public Sub SaveOptions()
		With g_oAppSettings_HKCU
			.SaveSetting(S_REG_KEY, "InsertInEntryPointRoutines", CInt(chkEntryPoint.Checked))
			.SaveSetting(S_REG_KEY, "EventHandler", CInt(chkEventHandler.Checked))
			.SaveSetting(S_REG_KEY, "Implementors", CInt(chkImplementor.Checked))
			.SaveSetting(S_REG_KEY, "Constructors", CInt(chkConstructors.Checked))
			.SaveSetting(S_REG_KEY, "EPUseParentScheme", CInt(chkUseParentForEntryPoint.Checked))
			.SaveSetting(S_REG_KEY, "InsertInNonEntryPointRoutines", CInt(chkNonEntryPoint.Checked))
			.SaveSetting(S_REG_KEY, "NEPUseParentScheme", CInt(chkUseParentForNonEntryPoint.Checked))
			.SaveSetting(S_REG_KEY, "InsertCSComments", CInt(chkEnableComments.Checked))

		End With
	End Sub
	''' <summary>
	''' Dependents are only disabled, not unchecked, so their Checked values are still saved while
	''' greyed out.
	''' </summary>
	Private Sub chkEntryPoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEntryPoint.CheckedChanged
		chkEventHandler.Enabled = chkEntryPoint.Checked
		chkImplementor.Enabled = chkEntryPoint.Checked
		chkConstructors.Enabled = chkEntryPoint.Checked
		chkUseParentForEntryPoint.Enabled = chkEntryPoint.Checked
		lblForEntryPoint.Enabled = chkEntryPoint.Checked
	End Sub
	''' <summary>
	''' Same pattern as the entry-point group, for the single non-entry-point dependent and its
	''' label.
	''' </summary>
	Private Sub chkNonEntryPoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNonEntryPoint.CheckedChanged
		chkUseParentForNonEntryPoint.Enabled = chkNonEntryPoint.Checked
		lblForNonEntryPoint.Enabled = chkNonEntryPoint.Checked
	End Sub
#End Region

#Region "Hint Methods"
	''' <summary>
	''' Focus hints bypass the timer and appear immediately; they are Nothing if focus arrives
	''' before Load has run SetHintVariables.
	''' </summary>
	Private Sub chkEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEntryPoint.Enter
		RaiseEvent ShowHint(sHintchkEntryPoint)
	End Sub
	Private Sub chkEventHandler_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEventHandler.Enter
		RaiseEvent ShowHint(sHintchkEventHandler)
	End Sub

	Private Sub chkImplementor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkImplementor.Enter
		RaiseEvent ShowHint(sHintchkImplementor)
	End Sub
	Private Sub chkConstructors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConstructors.Enter
		RaiseEvent ShowHint(sHintchkConstructors)
	End Sub
	Private Sub chkUseParentForEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseParentForEntryPoint.Enter
		RaiseEvent ShowHint(sHintchkUseParentForEntryPoint)
	End Sub
	Private Sub chkUseParentForNonEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseParentForNonEntryPoint.Enter
		RaiseEvent ShowHint(sHintchkUseParentForNonEntryPoint)
	End Sub

	Private Sub chkNonEntryPoint_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNonEntryPoint.Enter
		RaiseEvent ShowHint(sHintchkNonEntryPoint)
	End Sub
	Private Sub chkEnableComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableComments.Enter
		RaiseEvent ShowHint(sHintchkEnableComments)
	End Sub
#End Region

#Region "Hint Fields"
	''' <summary>
	''' Created lazily in SetDelayedHint; WithEvents is what wires oTmrDelayedHint_Elapsed to it.
	''' </summary>
	Private WithEvents oTmrDelayedHint As Timers.Timer
	''' <summary>
	''' Hint most recently scheduled; SetDelayedHint compares against it so moving inside one
	''' checkbox does not restart the countdown.
	''' </summary>
	Private sDelayedHint As String
	Private sHintchkEntryPoint As String
	Private sHintchkEventHandler As String
	Private sHintchkImplementor As String
	Private sHintchkConstructors As String
	Private sHintchkUseParentForEntryPoint As String
	Private sHintchkUseParentForNonEntryPoint As String
	Private sHintchkNonEntryPoint As String
	Private sHintchkEnableComments As String
#End Region

#Region "Hint Methods"
	''' <summary>
	''' Called from Load; until then every hint field is Nothing.
	''' </summary>
	Private Sub SetHintVariables()
		sHintchkEntryPoint = _
				"Check this option to insert exception handling code in constructors (VB.NET and C#), " & _
				"implementor and event handler routines (VB.NET only)."
		sHintchkEventHandler = "Check this option if you want CodeSMART to insert exception handling code " & _
				"in event handler routines (option available only for VB.NET)."
		sHintchkImplementor = "Check this option if you want CodeSMART to insert exception handling code in " & _
				"implementor routines (option available only for VB.NET)."
		sHintchkConstructors = "Check this option if you want CodeSMART to insert exception handling code in " & _
				"constructor routines."
		sHintchkUseParentForEntryPoint = _
				"Check this option to make sure that entry-point routines with no explicit exception handling " & _
				"scheme specified will inherit the parent's scheme."
		sHintchkUseParentForNonEntryPoint = _
				"Check this option to make sure that non entry-point routines with no explicit handler scheme " & _
				"specified will inherit the parent's scheme."
		sHintchkNonEntryPoint = _
				"Check this option to insert exception handling code in other methods that don't belong " & _
				"to the above mentioned categories."
		sHintchkEnableComments = _
				"With this option checked, CodeSMART will embrace the inserted error handling text within " & _
				"comment markers, in order to make possible future removals."
	End Sub
#End Region

#Region "MouseMove Methods"
	''' <summary>
	''' e.X and e.Y are relative to the checkbox that raised the event, not to the pane.
	''' </summary>
	Private Sub chkEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEntryPoint.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkEntryPoint)
	End Sub
	Private Sub chkEventHandler_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEventHandler.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkEventHandler)
	End Sub

	Private Sub chkImplementor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkImplementor.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkImplementor)
	End Sub
	Private Sub chkConstructors_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConstructors.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkConstructors)
	End Sub
	Private Sub chkUseParentForEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseParentForEntryPoint.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkUseParentForEntryPoint)
	End Sub
	Private Sub chkUseParentForNonEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkUseParentForNonEntryPoint.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkUseParentForNonEntryPoint)
	End Sub

	Private Sub chkNonEntryPoint_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNonEntryPoint.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkNonEntryPoint)
	End Sub
	Private Sub chkEnableComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableComments.MouseMove
		SetDelayedHint(e.X, e.Y, sHintchkEnableComments)
	End Sub
	''' <summary>
	''' An empty hint makes the timer show the generic prompt.
	''' </summary>
	Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
		SetDelayedHint(X, Y, "")
	End Sub
	''' <summary>
	''' ShowDescription always runs first and records the position as a side effect. The timer
	''' restarts only when the hint changes, so the hint appears 500 ms after the pointer last
	''' crossed into a different control. Trace: at Load, sDelayedHint is Nothing;
	''' ClearDescription(-1, -1) gets True from ShowDescription. String.Equals("", Nothing) is
	''' False, so sDelayedHint becomes "" and the timer starts, showing the generic prompt half a
	''' second later.
	''' </summary>
	Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
		If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then
			Return
		End If
		If Not String.Equals(sHint, sDelayedHint) Then
			'Set hint var and start timer
			sDelayedHint = sHint
			If oTmrDelayedHint Is Nothing Then
				oTmrDelayedHint = New Timers.Timer
				oTmrDelayedHint.Interval = 500
				' Makes Elapsed run on this control's UI thread, so ShowHint handlers may touch
				' controls.
				oTmrDelayedHint.SynchronizingObject = Me
			End If
			' Stop then Start resets the full 500 ms countdown instead of letting an earlier one
			' finish.
			oTmrDelayedHint.Stop()
			oTmrDelayedHint.Start()
		End If
	End Sub
	Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
		On Error Resume Next
		With Me
			' Stopping here makes each scheduling fire once, since the timer would otherwise
			' repeat every interval.
			oTmrDelayedHint.Stop()
			' An empty hint means the pointer is over the pane background, or the pane was just
			' loaded.
			If sDelayedHint.Length > 0 Then
				RaiseEvent ShowHint(sDelayedHint)
			Else
				RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
			End If
		End With
	End Sub
	''' <summary>
	''' Static locals keep one last position for the whole pane and start at 0,0. Passing -1,-1
	''' forces True. Example: a move to (5,7) returns True and stores it, and a second (5,7) returns
	''' False. Because coordinates are control-relative, the same X,Y on a different checkbox also
	''' returns False, though SetDelayedHint still proceeds when the hint differs.
	''' </summary>
	Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
		Static nLastMenuOptionX As Integer
		Static nLastMenuOptionY As Integer
		'If multiple pixel moves then ok to display new stats
		'otherwise only 1 pixel moves will cause flicker
		If (X = -1 And Y = -1) Then		'If called manually
			Return True
		ElseIf (nLastMenuOptionX = X And nLastMenuOptionY = Y) Then		'No movement
			Return False
		Else		'Set last positions
			nLastMenuOptionX = X
			nLastMenuOptionY = Y
			Return True
		End If
	End Function
	''' <summary>
	''' Moving over empty pane area schedules the generic prompt.
	''' </summary>
	Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
		ClearDescription(e.X, e.Y)
	End Sub
	''' <summary>
	''' SetHintVariables must come before ClearDescription so later hints are not Nothing.
	''' </summary>
	Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		SetHintVariables()
		ClearDescription(-1, -1)
	End Sub

	''' <summary>
	''' Stopping and disposing prevents Elapsed from firing on a disposed control.
	''' </summary>
	Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
		If oTmrDelayedHint IsNot Nothing Then
			oTmrDelayedHint.Stop()
			oTmrDelayedHint.Dispose()
			oTmrDelayedHint = Nothing
		End If
	End Sub

#End Region
End Class
