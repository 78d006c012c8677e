' Registers three manager commands (AutoText, SmartComplete and Code Library Explorer) with the
' IDE. Each is added as a named command, a captioned menu button and an icon-only toolbar button,
' and the class opens the matching manager window when one is invoked. HandleCommand maps a
' command name to a private opener. Each opener first hides the suggestion popup, then uses its
' own busy flag to drop a request that arrives while the same manager is still being shown. The
' name strings passed to the setup methods must equal the Case labels in HandleCommand, or the
' button fires and nothing is dispatched.
Imports EnvDTE
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals

Namespace AppCommandbars

	Friend Class CbrManagers


		Private m_wndCSM As Window
		''' <summary>
		''' Busy flags, one per opener. Each is True only while its opener is running and is reset
		''' in that opener's Finally block.
		''' </summary>
		Private m_fDoingSmartComplete As Boolean
		Private m_fDoingAutoText As Boolean
		Private m_fDoingSolutionLib As Boolean

#Region " Callbacks "

		''' <summary>
		''' Menu buttons use icon-and-caption style. Only the Code Library Explorer entry is given
		''' shortcut text to display, which is taken from the shared keyboard-shortcut table.
		''' </summary>
		Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

			'Add the AutoText Manager button ========================================================================
			'
			CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
								 "AutoTextManager", _
								 "&AutoText Manager...", _
								 "Opens the 'AutoText Manager' window", EResImage.eciAutoTextManager, "AXCS100b", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

			'Add the SmartComplete Manager button ===================================================================
			'
			CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
								 "SmartCompleteManager", _
								 "S&martComplete Manager...", _
								 "Opens the 'SmartComplete Manager' window", EResImage.eciNone, "AXCS109", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

			'Add the CodeLibraryExplorer button =====================================================================
			'
			CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
								 "CodeLibraryExplorer", _
								 "Code &Library Explorer", _
								 "Opens the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, "AXCS110", False, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CodeLibraryManager), 0, False)
		End Sub

		''' <summary>
		''' Registers the bare commands under the same names the buttons and HandleCommand use. Code
		''' Library Explorer is the only one given a key binding.
		''' </summary>
		Sub UISetup_AddCommands()

			'Add the AutoTextManager command
			CmbUtils.AddCommand(g_dteMain, g_addinMain, _
								"AutoTextManager", _
								"&AutoText Manager...", _
								"Opens the 'AutoText Manager' window", EResImage.eciAutoTextManager, "")

			'Add the SmartComplete Manager command
			CmbUtils.AddCommand(g_dteMain, g_addinMain, _
								"SmartCompleteManager", _
								"S&martComplete Manager...", _
								"Opens the 'SmartComplete Manager' window", EResImage.eciNone, "")

			'Add the CodeLibraryExplorer command
			CmbUtils.AddCommand(g_dteMain, g_addinMain, _
								"CodeLibraryExplorer", _
								"Code &Library Explorer", _
								"Opens the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CodeLibraryManager))
		End Sub

		''' <summary>
		''' Icon-only toolbar copies of the menu buttons. They carry the same command names, so
		''' clicks from either bar reach the same opener.
		''' </summary>
		Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

			'Add the AutoTextManager command
			CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
								 "AutoTextManager", _
								 "&AutoText Manager...", _
								 "Opens the 'AutoText Manager' window", EResImage.eciAutoTextManager, "C_1", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

			'Add the SmartComplete Manager command
			CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
								 "SmartCompleteManager", _
								 "S&martComplete Manager...", _
								 "Opens the 'SmartComplete Manager' window", EResImage.eciNone, "C_7", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

			'Add the CodeLibraryExplorer command
			CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
								 "CodeLibraryExplorer", _
								 "Code &Library Explorer", _
								 "Opens the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, "C_2", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

		End Sub


		Public Sub SetToolbarButtonsVisibility()
			With g_oAppSettings_HKCU
			End With
		End Sub

		Public Sub SetEditCommandButtonsVisibility()
			With g_oAppSettings_HKCU
			End With
		End Sub


		'	Handle command events passed by the CodeSMART addin
		'--------------------------------------------------------------------------------------
		Function HandleCommand(ByVal CmdName As String) As Boolean
			' Starts as True and is cleared only for an unknown name. For example,
			' "AutoTextManager" returns True after AutoText runs, while an unknown name returns
			' False without doing anything.
			Dim fHandled As Boolean = True

			Select Case CmdName

				Case "AutoTextManager" : AutoText()
				Case "CodeLibraryExplorer" : CodeLibraryExplorer()
				Case "SmartCompleteManager" : TextSuggest()
				Case Else : fHandled = False

			End Select

			Return fHandled
		End Function
#End Region

		Private Sub TextSuggest()

			' Any error while hiding the popup is swallowed, so a failed hide never stops the
			' manager from opening.
			Try
				If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
			Catch
			End Try

			' A second request made while this manager is still being shown returns at once,
			' instead of opening it again.
			If m_fDoingSmartComplete Then Exit Sub
			Try
				m_fDoingSmartComplete = True

				g_oCodeManagers.ShowTextSuggestManager()

			Catch axE As SyvoRixException
				' SyvoRixException goes up to the caller unchanged. Any other exception is
				' reported and swallowed, so HandleCommand still returns True.
				Throw
			Catch ex As Exception
				Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
						"SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrManagers.TextSuggest", ex)
			Finally
				' This runs on every exit path from the Try, including a rethrow, so the flag is
				' always False once the call ends.
				m_fDoingSmartComplete = False
			End Try
		End Sub


		Private Sub AutoText()

			Try
				If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
			Catch
			End Try

			If m_fDoingAutoText Then Exit Sub
			Try
				m_fDoingAutoText = True

				' The manager window is shown before its items are loaded. If showing it throws,
				' the load is skipped.
				g_oCodeManagers.ShowAutotextManager()
				g_oAutoText.LoadAutoTextItems()

			Catch axE As SyvoRixException
				Throw
			Catch ex As Exception
				Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
						"SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrManagers.AutoText", ex)
			Finally
				m_fDoingAutoText = False
			End Try
		End Sub


		Private Sub CodeLibraryExplorer()

			Try
				If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
			Catch
			End Try

			' Same guard as the other openers. The flag is cleared in Finally, so even a rethrown
			' error does not leave this command blocked.
			If m_fDoingSolutionLib Then Exit Sub
			Try
				m_fDoingSolutionLib = True

				g_oCodeManagers.ShowCodeLibraryExplorer()

			Catch axE As SyvoRixException
				Throw
			Catch ex As Exception
				Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
						"SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrManagers.CodeLibraryExplorer", ex)
			Finally
				m_fDoingSolutionLib = False
			End Try
		End Sub

	End Class

End Namespace
