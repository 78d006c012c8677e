' Options pane for Solution Explorer sorting. InitOptions reads check states from
' g_oAppSettings_HKCU under the "Solution Explorer" section, and SaveOptions writes them back as 1
' or 0. Alphabetic sorting cannot stay selected: choosing it is undone in favour of code order,
' with a warning. Focusing a control raises ShowHint at once. Mouse movement goes through
' SetDelayedHint, ShowDescription and a 500 ms timer, so ShowHint fires 500 ms after the hint
' under the pointer changes. Load must run first, because it fills the hint texts and primes the
' timer.
Option Strict On
Option Explicit On

Imports System.Timers

Friend Class ctlPane_SolutionExplorer_Sorting
	
	Private Const S_REG_KEY As String = "Solution Explorer"
	''' <summary>
	''' Set just before the handler unchecks radSortAlpha itself, so the CheckedChanged event that
	''' this raises is swallowed and does not warn twice.
	''' </summary>
	Private bPreventReentrance_radSortAlpha As Boolean
	Private bFromInitOptions As Boolean
	
	Public Sub InitOptions()
		Dim oAppSett As CyvaTor.CAppSettings
		
		bFromInitOptions = True
		oAppSett = g_oAppSettings_HKCU
		
		' The sort radios are forced to code order whatever was stored, and the three grouping
		' boxes are then disabled to match.
		With oAppSett
			'Sorting options
			radSortAlpha.Checked = False
			radSortIgnore.Checked = True
			
			' The default of 1 means a missing setting reads as checked; any stored nonzero number
			' also counts as checked.
			chkGroupByType.Checked = CInt(.GetSetting(S_REG_KEY, "CEGroupByType", 1)) <> 0
			chkGroupPublic.Checked = CInt(.GetSetting(S_REG_KEY, "CEGroupPublic", 1)) <> 0
			chkLeaveEnums.Checked = CInt(.GetSetting(S_REG_KEY, "CESortEnumsStructsMapsAsInCode", 1)) <> 0
			chkLeaveEnums.Enabled = radSortAlpha.Checked
			chkGroupByType.Enabled = radSortAlpha.Checked
			chkGroupPublic.Enabled = radSortAlpha.Checked
			
			chkAspx.Checked = CInt(.GetSetting(S_REG_KEY, "AspxCodeBehindFirst", 1)) <> 0
			
		End With
		
		oAppSett = Nothing
		bFromInitOptions = False
	End Sub
	
	Public Sub SaveOptions()
		Dim oAppSett As CyvaTor.CAppSettings
		oAppSett = g_oAppSettings_HKCU
		With oAppSett
			'Sorting options
			.SaveSetting(S_REG_KEY, "SortCENodes", IIf(radSortAlpha.Checked, 1, 0))
			.SaveSetting(S_REG_KEY, "CEGroupByType", IIf(chkGroupByType.Checked, 1, 0))
			.SaveSetting(S_REG_KEY, "CEGroupPublic", IIf(chkGroupPublic.Checked, 1, 0))
			.SaveSetting(S_REG_KEY, "CESortEnumsStructsMapsAsInCode", IIf(chkLeaveEnums.Checked, 1, 0))
			.SaveSetting(S_REG_KEY, "AspxCodeBehindFirst", IIf(chkAspx.Checked, 1, 0))
		End With
		oAppSett = Nothing
	End Sub
	
	Private Sub radSortAlpha_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radSortAlpha.CheckedChanged
		On Error Resume Next
		' Trace: the user clicks radSortAlpha and the flag is False, so the Else branch runs. It
		' sets the flag and unchecks radSortAlpha, which re-enters here with the flag True and
		' only clears it. The branch then selects radSortIgnore and warns.
		If bPreventReentrance_radSortAlpha Then
			bPreventReentrance_radSortAlpha = False
		Else
			bPreventReentrance_radSortAlpha = True
			radSortAlpha.Checked = False
			radSortIgnore.Checked = True
			radSortIgnore.Focus()
			Dim oG As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobalClass
			oG.ShowWarning("Advanced node sorting is not available in the evaluation version.")
		End If
	End Sub

    ''' <summary>
    ''' Re-syncs only chkGroupPublic with the alphabetic radio each time the pane is shown or
    ''' hidden.
    ''' </summary>
    Private Sub ctlPane_SolutionExplorer_Sorting_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        chkGroupPublic.Enabled = radSortAlpha.Checked
    End Sub
    ''' <summary>
    ''' Created on first use in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    ''' <summary>
    ''' Filled by SetHintVariables during Load; until then each is Nothing.
    ''' </summary>
    Private sHintradSortAlpha, sHintradSortIgnore, sHintchkGroupByType, sHintchkGroupPublic, sHintchkLeaveEnums, sHintchkAspx As String

    Public Event ShowHint(ByVal HintMsg As String)


    Private Sub SetHintVariables()
		sHintradSortAlpha = "Check this option to ensure code elements in the Code Explorer tree are sorted alphanumerically."
		sHintradSortIgnore = "Check this option to ensure code elements in the Code Explorer tree are sorted after their position in code."
		sHintchkGroupByType = "Check this option if you want code element nodes in the Code Explorer to be grouped based on their type."
		sHintchkGroupPublic = "With this option checked, CodeSMART will place public member nodes in front of non-public ones (requires the 'Use bold font for public members' option)."
		sHintchkLeaveEnums = "Check this option to insure enum, struct and map items are displayed within their parents exactly as in code."
		sHintchkAspx = "Check this option to have 'aspx' dependant files sorted in a logical manner (the code behind file always comes first), in opposite to the alphabetical sort criterion."
	End Sub
	
	
	''' <summary>
	''' Focus raises the hint straight away, without the timer delay used for mouse movement.
	''' </summary>
	Private Sub radSortAlpha_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radSortAlpha.Enter
		RaiseEvent ShowHint(sHintradSortAlpha)
	End Sub
	
	Private Sub radSortIgnore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radSortIgnore.Enter
		RaiseEvent ShowHint(sHintradSortIgnore)
	End Sub
	
	Private Sub chkGroupByType_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGroupByType.Enter
		RaiseEvent ShowHint(sHintchkGroupByType)
	End Sub
	
	Private Sub chkGroupPublic_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGroupPublic.Enter
		RaiseEvent ShowHint(sHintchkGroupPublic)
	End Sub
	
	Private Sub chkLeaveEnums_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLeaveEnums.Enter
		RaiseEvent ShowHint(sHintchkLeaveEnums)
	End Sub
	
	Private Sub chkAspx_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAspx.Enter
		RaiseEvent ShowHint(sHintchkAspx)
	End Sub
	
	Private Sub chkAspx_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkAspx.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		SetDelayedHint(CInt(X), CInt(Y), sHintchkAspx)
	End Sub
	
	Private Sub chkLeaveEnums_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkLeaveEnums.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		SetDelayedHint(CInt(X), CInt(Y), sHintchkLeaveEnums)
	End Sub
	
	Private Sub radSortAlpha_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles radSortAlpha.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		SetDelayedHint(CInt(X), CInt(Y), sHintradSortAlpha)
	End Sub
	
	Private Sub radSortIgnore_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles radSortIgnore.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		SetDelayedHint(CInt(X), CInt(Y), sHintradSortIgnore)
	End Sub
	
	Private Sub chkGroupByType_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkGroupByType.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		SetDelayedHint(CInt(X), CInt(Y), sHintchkGroupByType)
	End Sub
	
	Private Sub chkGroupPublic_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkGroupPublic.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		SetDelayedHint(CInt(X), CInt(Y), sHintchkGroupPublic)
	End Sub
	
	''' <summary>
	''' A move over the pane background passes an empty hint, which the timer later turns into the
	''' default prompt.
	''' </summary>
	Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
		SetDelayedHint(X, Y)
	End Sub
	
	Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
		' Returns early only when the pointer has not moved and the hint is the same. Example: two
		' events at (5,4) over chkAspx, where the second returns here.
		If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
		
		' The timer restarts only when the hint text changes. VB string equality treats Nothing as
		' "", so the blank hint passed at load is let through explicitly and starts it.
		If sDelayedHint Is Nothing OrElse Not (sHint = sDelayedHint) Then
			sDelayedHint = sHint
			If oTmrDelayedHint Is Nothing Then
				oTmrDelayedHint = New System.Timers.Timer
				' Without this, a move within the same control at new coordinates would leave the
				' running timer alone rather than restart it.
				oTmrDelayedHint.Interval = 500
				oTmrDelayedHint.SynchronizingObject = Me
			End If
			oTmrDelayedHint.Stop()
			oTmrDelayedHint.Start()
		End If
	End Sub
	
	''' <summary>
	''' The SynchronizingObject is the pane, so Elapsed runs on the UI thread and ShowHint
	''' subscribers are called there.
	''' </summary>
	Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
		On Error Resume Next
		' Stopped on each tick, so each restart gives exactly one ShowHint call instead of one
		' every 500 ms.
		oTmrDelayedHint.Stop()
		If sDelayedHint.Length > 0 Then
			RaiseEvent ShowHint(sDelayedHint)
		Else
			RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
		End If
	End Sub
	
	''' <summary>
	''' Last pointer coordinates seen by ShowDescription; a (-1,-1) call never overwrites them.
	''' </summary>
	Private m_iLastX As Integer
	Private m_iLastY As Integer
	''' <summary>
	''' (-1,-1) is a sentinel that always reports a change. Otherwise it returns False for a repeat
	''' of the stored point, and True after storing a new one. Example: (7,2) then (7,2) gives True
	''' then False.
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
	
	Private Sub Me_MouseMove(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles MyBase.MouseMove
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		ClearDescription(CInt(X), CInt(Y))
	End Sub
	
	Private Sub Me_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		SetHintVariables()
		' Primes the timer with a blank hint, so the default prompt appears 500 ms after the pane
		' loads.
		ClearDescription(-1, -1)
	End Sub

	Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
		' Stopping before disposing keeps a pending tick from raising ShowHint on a disposed pane.
		If oTmrDelayedHint IsNot Nothing Then
			oTmrDelayedHint.Stop()
			oTmrDelayedHint.Dispose()
			oTmrDelayedHint = Nothing
		End If
	End Sub
End Class
