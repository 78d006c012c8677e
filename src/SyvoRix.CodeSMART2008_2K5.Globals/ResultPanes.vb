' Drives the shared result pane context menu, which CmbUtils.GetCommandbar creates on first use.
' SetNewButtonsVisibility records the active pane in CurrentPane and shows only the menu items
' that fit it. ShowPopup then enables items from the pane's state and shows the menu; because it
' reads CurrentPane, SetNewButtonsVisibility has to run first. GroupByFieldTag keeps the field
' info from the last popup for later reads.
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Utility

Public Class ResultPanes

	Public Shared CurrentPane As String
	Public Shared GroupByFieldTag As String

	Public Shared Sub SetNewButtonsVisibility(ByVal oDTE As EnvDTE.DTE, ByVal oAddin As EnvDTE.AddIn, ByVal NewCommandName As String)
		Dim Cmb As CommandBar
		Dim CommandName As String

		Cmb = CmbUtils.GetCommandbar(oDTE, CMB_MENU_RESULT_PANE, True)
		If Cmb Is Nothing Then Exit Sub
		CurrentPane = NewCommandName

		' Controls not mapped to an add-in command are always shown, as are the pane's own command
		' and every 'ResultPane_' command; other add-in commands are hidden. With
		' 'FindAndReplace1', for example, 'FindAndReplace2' is hidden and 'ResultPane_Clear' is
		' shown.
		For Each entryX As CommandBarControl In Cmb.Controls
			CommandName = CmbUtils.GetCommandNameFromControl(oDTE, oAddin, entryX)
			If CommandName.Length = 0 Then
				entryX.Visible = True
			Else
				If (CommandName = NewCommandName) Then
					entryX.Visible = True
				ElseIf CommandName.StartsWith("ResultPane_") Then
					entryX.Visible = True
				Else
					entryX.Visible = False
				End If
			End If
		Next
	End Sub

	Public Shared Sub ShowPopup(ByVal oDTE As EnvDTE.DTE, ByVal oAddin As EnvDTE.AddIn, ByVal iHitTest As Integer, ByVal Docked As Boolean, ByVal GroupByBoxVisible As Boolean, ByVal RowCount As Integer, ByVal IsRowSelected As Boolean, ByVal CanRefresh As Boolean, ByVal HitExtraInfo As String)
		Dim Cmb As CommandBar
		Dim IsSolutionOpen As Boolean

		Cmb = CmbUtils.GetCommandbar(oDTE, CMB_MENU_RESULT_PANE, True)
		If Cmb Is Nothing Then Exit Sub
		' A solution counts as open when it has at least one project; most items need one.
		IsSolutionOpen = oDTE.Solution.Projects.Count > 0

		For Each entryX As CommandBarControl In Cmb.Controls
			Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, entryX)
				Case "ResultPane_BrowseInCode"
					entryX.Enabled = IsSolutionOpen And IsRowSelected

				Case "ResultPane_Clear", "ResultPane_SaveFile", "ResultPane_Print"
					entryX.Enabled = IsSolutionOpen And (RowCount > 0)

				Case "ResultPane_GrouByBox"
					entryX.Enabled = True

				Case "ResultPane_GroupBy", "ResultPane_Hide", "ResultPane_ShowFields", "ResultPane_SortBy"
					entryX.Enabled = True

				Case "ResultPane_GroupByField"
					' Field info starting with 'C', in either case, offers grouping; any other
					' text offers ungrouping; an empty value disables the item.
					If HitExtraInfo.Length = 0 Then
						entryX.Caption = "&Group By This Field"
						entryX.Enabled = False
					Else
						If HitExtraInfo.ToUpper.StartsWith("C") Then
							entryX.Caption = "&Group By This Field"
						Else
							entryX.Caption = "Don't &Group By This Field"
						End If
						entryX.Enabled = True
					End If
					GroupByFieldTag = HitExtraInfo

				Case "ResultPane_LoadFile"
					entryX.Enabled = IsSolutionOpen

				Case "ResultPane_Refresh"
					entryX.Enabled = CanRefresh

				Case "ResultPane_OpenAll"
					' Open All is shown only for the two find-and-replace panes.
					entryX.Visible = CurrentPane.Equals("FindAndReplace1") Or CurrentPane.Equals("FindAndReplace2")
					entryX.Enabled = IsSolutionOpen And (RowCount > 0)

				Case Else
					' Any other item, including the pane's own command, is enabled only while a
					' solution is open.
					entryX.Enabled = IsSolutionOpen
			End Select
		Next

		Cmb.ShowPopup()
	End Sub

End Class
