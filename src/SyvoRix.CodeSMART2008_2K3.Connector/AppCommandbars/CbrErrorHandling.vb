' Registers the 'Try...Catch' and line-number commands with the IDE and sends each one, when it
' fires, to a handler. The UISetup methods create named commands and place buttons for them on a
' main-menu popup, a toolbar and the code window menus. Those buttons use the same command-name
' strings that HandleCommand matches. Each handler hides the suggestion window and checks for a
' Visual Basic document or an open project. It then builds a fresh worker object for one operation
' and drops it afterwards. Four Boolean fields block re-entry into some handlers, the add-in's own
' exception type is passed back to the caller, and any other exception is shown in a message.
#Region "Imports directives"

Imports System.Windows.Forms
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.ErrorHandling
Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils

#End Region

Namespace AppCommandbars
     
''' <summary>
''' Keeps no state except four re-entrancy flags. All editor, settings and database access goes
''' through globals such as g_dteMain, g_addinMain, g_oAppSettings_HKCU and g_oDbServer, so these
''' must be set before any method here runs.
''' </summary>
Friend Class CbrErrorHandling

#Region "Private Vars"

    ''' <summary>
    ''' Re-entrancy guards. m_bInProcessTC1 covers EncloseSelectionInSpecificTryCatch,
    ''' m_bInProcessTC3 covers TryCatchTemplatesManager and m_bInInsertBulk covers
    ''' InsertTryCatchBulk. Each is set True on entry and cleared in its handler's Finally, so a
    ''' second click while the first call is still running returns at once.
    ''' </summary>
    Dim m_bInProcessTC1, m_bInProcessTC3, m_bInInsertBulk As Boolean
    ''' <summary>
    ''' Guard read only by EncloseEachLineInSpecificTryCatch_Menu.
    ''' </summary>
    Dim m_bInProcessELTC2 As Boolean

#End Region

#Region "UI Commands setup methods"

    ''' <summary>
    ''' Builds the main-menu popup and its nine buttons. Each button's command-name string must
    ''' match a name registered in UISetup_AddCommands and a Case in HandleCommand, so all three
    ''' must be kept in step when a command is renamed or added.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

        ' Parent bar for all nine buttons added below.
        Dim oPopup As CommandBar

		'Get/Add command with popup menu
		oPopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "'Try...Catch' Excep&tion Blocks", "AXCS162b", True)

        '-> 1st level items

        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                        "EncloseSelectionInDefaultTryCatch", _
                        "Enclose Selection in &Default 'Try...Catch'", _
                        "Encloses the selected code into the default 'Try..Catch' block", , , False, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInDefaultTryCatch))

        ' Only three buttons in this popup pass an image: this one, the bulk insert and the
        ' templates manager. The others leave that argument out.
        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                        "EncloseSelectionInSpecificTryCatch", _
                        "Enclose Selection in &Specific 'Try...Catch'", _
                        "Encloses the selected code into a specific 'Try..Catch' block", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatch, , False, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch))

        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                        "EncloseEachLineInDefaultTryCatch", _
                        "Enclose &Each Line in Default 'Try...Catch'", _
                        "Encloses each line in the selected code into the default 'Try..Catch' block", , , True, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInDefaultTryCatch))

        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                        "EncloseEachLineInSpecificTryCatch", _
                        "Enclose E&ach Line in Specific 'Try...Catch'", _
                        "Encloses each line in the selected code into a specific 'Try..Catch' block", , , False, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInSpecificTryCatch))
                        
        ' The bulk and line-number buttons pass no shortcut text, unlike the four enclose buttons
        ' above, which look theirs up in g_oKeybShortcuts.
        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                        "InsertTryCatchMemberBlocks", _
                        "&Insert 'Try...Catch' Member Block(s)...", _
                        "Inserts 'Try...Catch' Member Block(s) at a specified scope", _
                        SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatchBulk, , True, MsoButtonStyle.msoButtonIconAndCaption)

        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                        "RemoveTryCatchMemberBlocks", _
                        "&Remove 'Try...Catch' Member Block(s)...", _
                        "Removes 'Try...Catch' Member Block(s) from a specified scope", , , False, MsoButtonStyle.msoButtonIconAndCaption)

		Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
						"InsertLineNumbers", _
						"Insert &Line Numbers...", _
						"Inserts Line Numbers at a specified scope", , , True, MsoButtonStyle.msoButtonIconAndCaption)

		Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
						"RemoveLineNumbers", _
						"Remo&ve Line Numbers...", _
						"Removes Line Numbers from a specified scope", , , False, MsoButtonStyle.msoButtonIconAndCaption)


		Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
						"CustomizeTryCatchTemplates", _
						"&Customize the 'Try...Catch' Templates...", _
                        "Opens the 'Try..Catch' Templates Manager", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatchManager, , True, MsoButtonStyle.msoButtonIconAndCaption)

    End Sub ' UISetup_AddToMenu


    ''' <summary>
    ''' Registers the commands without placing them on any bar. It adds eleven names. Two of them,
    ''' InsertTryCatchMemberBlocksCW and RemoveTryCatchMemberBlocksCW, get no button in the main
    ''' menu; UISetup_AddToCodeWindowMenu places those on the code window menus. Every name here
    ''' must match a Case in HandleCommand.
    ''' </summary>
    Public Sub UISetup_AddCommands()

        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseSelectionInDefaultTryCatch", _
                    "Enclose Selection in &Default 'Try...Catch'", _
                    "Encloses the selected code into the default 'Try..Catch' block", , _
                    g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInDefaultTryCatch))

        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseSelectionInSpecificTryCatch", _
                        "Enclose Selection in &Specific 'Try...Catch'", _
                        "Encloses the selected code into a specific 'Try..Catch' block", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatch, _
                        g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch))

        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseEachLineInDefaultTryCatch", _
                    "Enclose &Each Line in Default 'Try...Catch'", _
                    "Encloses each line in the selected code into the default 'Try..Catch' block", , _
                    g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInDefaultTryCatch))

        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseEachLineInSpecificTryCatch", _
                        "Enclose E&ach Line in Specific 'Try...Catch'", _
                        "Encloses each line in the selected code into a specific 'Try..Catch' block", , _
                       g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInSpecificTryCatch))

        ' Passes an empty shortcut string, where the enclose commands pass a looked-up one. The
        ' remove and line-number commands leave that argument out altogether.
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertTryCatchMemberBlocks", _
                        "&Insert 'Try...Catch' Member Block(s)...", _
                        "Inserts 'Try...Catch' Member Block(s) at a specified scope", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatchBulk, "")

        ' A separate command name from InsertTryCatchMemberBlocks, so HandleCommand can send it to
        ' InsertTryCatchBlocks_CW instead of InsertTryCatchBulk.
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertTryCatchMemberBlocksCW", _
                        "&Insert 'Try...Catch' Member Block(s)", _
                        "Inserts 'Try...Catch' member block(s) in the current method/class/namespace or full document", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatchBulk, "")

        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveTryCatchMemberBlocks", _
                        "&Remove 'Try...Catch' Member Block(s)...", _
                        "Removes 'Try...Catch' Member Block(s) from a specified scope")

        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveTryCatchMemberBlocksCW", _
                        "&Remove 'Try...Catch' Member Block(s)", _
                        "Removes 'Try...Catch' Member Block(s) from the current method/class/namespace or full document")

		Globals.CmbUtils.AddCommand( g_dteMain, g_addinMain, "InsertLineNumbers", _
									"Insert &Line Numbers...", _
									"Inserts Line Numbers at a specified scope")

		Globals.CmbUtils.AddCommand( g_dteMain, g_addinMain, "RemoveLineNumbers", _
									"Remo&ve Line Numbers...", _
									"Removes Line Numbers from a specified scope")

		Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CustomizeTryCatchTemplates", _
						"&Customize the 'Try...Catch' Templates...", _
                        "Opens the 'Try..Catch' Templates Manager", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatchManager, "")

    End Sub ' UISetup_AddCommands


    ''' <summary>
    ''' Adds just two icon-only buttons to the given toolbar: the specific enclose command and the
    ''' bulk insert. The "B_5" and "B_6" strings are handed to AddButton as they stand.
    ''' </summary>
    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

        'Add command to toolbar
		Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                    "EncloseSelectionInSpecificTryCatch", _
                    "Enclose Selection in a &Specific 'Try...Catch'", _
                    "Encloses the selected code into a specific 'Try..Catch' block", _
                    SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatch, "B_5", True, MsoButtonStyle.msoButtonIcon, _
                    g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch))

		Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
					"InsertTryCatchMemberBlocks", _
					"&Insert 'Try...Catch' Member Block(s)...", _
					"Inserts 'Try..Catch' Member Block(s) at a specified scope", _
                    SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciTryCatchBulk, "B_6", False, MsoButtonStyle.msoButtonIcon)

    End Sub ' UISetup_AddToToolbar


    Public Sub SetToolbarButtonsVisibility()

        With g_oAppSettings_HKCU
            'Future use
        End With

    End Sub ' SetToolbarButtonsVisibility

    ''' <summary>
    ''' Fills both the code window bar and its popup with the same two buttons by calling the
    ''' private overload once for each.
    ''' </summary>
    Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, _
                    ByVal PopupCommandbar As CommandBar)

        UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
        UISetup_AddToCodeWindowMenu(PopupCommandbar)

    End Sub 'UISetup_AddToCodeWindowMenu

    ''' <summary>
    ''' Returns quietly when the bar is Nothing. A caller of the public overload can therefore pass
    ''' Nothing for either bar and still have the other one filled.
    ''' </summary>
    Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

        If ParentCommandbar Is Nothing Then Exit Sub

        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                    "InsertTryCatchMemberBlocksCW", _
                    "&Insert 'Try...Catch' Member Block(s)", _
                    "Inserts 'Try...Catch' member block(s) in the current method/class/namespace or full document", _
                    EResImage.eciTryCatchBulk, "CodeSMART_D_2", True, MsoButtonStyle.msoButtonIconAndCaption)

        ' The empty argument gives this button no image, unlike the insert button above.
        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                    "RemoveTryCatchMemberBlocksCW", _
                    "&Remove 'Try...Catch' Member Block(s)", _
                    "Removes 'Try...Catch' member block(s) from the current method/class/namespace or full document", _
                    , "CodeSMART_D_7", False, MsoButtonStyle.msoButtonIconAndCaption)

    End Sub 'UISetup_AddToCodeWindowMenu

    Public Sub SetEditCommandButtonsVisibility()

        With g_oAppSettings_HKCU
            'Future use
        End With

    End Sub ' SetEditCommandButtonsVisibility

#End Region

#Region "Execution Cmb_OnClick Handler"

    ''' <summary>
    ''' Dispatches a command by name. It returns True whenever the name matches a Case, even if the
    ''' handler then exits early or reports its own error. For example, "RemoveLineNumbers" runs
    ''' RemoveLineNumbers and gives True, while an unknown "Foo" runs nothing and gives False.
    ''' Exceptions of the add-in's own type thrown by a handler pass through here to this method's
    ''' caller.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Dim bRes As Boolean = True

        Select Case CmdName

            Case "EncloseSelectionInDefaultTryCatch"
                EncloseSelectionInDefaultTryCatch()

            Case "EncloseSelectionInSpecificTryCatch"
                EncloseSelectionInSpecificTryCatch()

            Case "InsertTryCatchMemberBlocks"
                InsertTryCatchBulk()

            ' The code-window variant has its own handler. That handler checks for an active
            ' Visual Basic document rather than an open project.
            Case "InsertTryCatchMemberBlocksCW"
                InsertTryCatchBlocks_CW()

            Case "RemoveTryCatchMemberBlocks"
                RemoveTryCatchBulk()

            Case "RemoveTryCatchMemberBlocksCW"
                RemoveTryCatchBulk_CW()

            Case "CustomizeTryCatchTemplates"
                TryCatchTemplatesManager()

            Case "EncloseEachLineInDefaultTryCatch"
                EncloseEachLineInDefaultTryCatch_Menu()

            Case "EncloseEachLineInSpecificTryCatch"
                EncloseEachLineInSpecificTryCatch_Menu()

			Case "InsertLineNumbers"
				InsertLineNumbers()

			Case "RemoveLineNumbers"
				RemoveLineNumbers()

            ' An unknown name leaves bRes False, which tells the caller that this class did not
            ' handle the command.
            Case Else: bRes = False

        End Select

        Return bRes

    End Function

#End Region

#Region "Handler Implementations"

	''' <summary>
	''' Inserts line numbers through a CEH object that lives only for this call. The object is
	''' created, initialised with the IDE, both settings stores and the two database handles, used
	''' once and then shut down. The document check comes first, so no CEH is created when no
	''' supported document is active.
	''' </summary>
	Private Sub InsertLineNumbers()																											' InsertLineNumbers

		Dim oCEH As AxCsEHNet2K3.CEH

		Try

			'Check if there is an available active document and if it is supported
			If IsActiveDocumentLanguageSupported(g_dteMain, CodeSMART2008_2K3.Globals.ELanguageType.eltVBasic) = False Then
				StdNoDocActiveMessage()
				Exit Sub
			End If

			'Instantiate and prepare the Error Handling Network Component to be used
			oCEH = New AxCsEHNet2K3.CEH
			oCEH.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam)

			'Insert the Line Numbers
			Try
				' The inner Finally makes Shutdown run even when the insertion throws; the
				' exception then moves on to the outer Catch clauses. The 0 argument is passed as
				' given.
				oCEH.InsertLNUnattended(0)
			Finally
				'Deallocate the Error Handling Network Component and 
				'run the shut-down feature since this is not a remote component. 
				oCEH.Shutdown()
			End Try
			oCEH = Nothing

		Catch oEx As SyvoRixException

			' SyvoRixException must be caught before Exception, because VB uses the first Catch
			' that matches. Those exceptions go back out through HandleCommand; every other
			' exception is shown to the user here and goes no further.
			Throw

		Catch oEx As Exception

			ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.InsertLineNumbers", oEx)

		End Try

	End Sub ' InsertLineNumbers

	''' <summary>
	''' Follows the same sequence as InsertLineNumbers: document check, CEH creation and Init, then
	''' RemoveLNUnattended as the operation, then Shutdown.
	''' </summary>
	Private Sub RemoveLineNumbers()																											' RemoveLineNumbers

		Dim oCEH As AxCsEHNet2K3.CEH

		Try

			'Check if there is an available active document and if it is supported
			If IsActiveDocumentLanguageSupported(g_dteMain, CodeSMART2008_2K3.Globals.ELanguageType.eltVBasic) = False Then
				StdNoDocActiveMessage()
				Exit Sub
			End If

			'Instantiate and prepare the Error Handling Network Component to be used
			oCEH = New AxCsEHNet2K3.CEH
			oCEH.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam)

			'Remove the Line Numbers
			oCEH.RemoveLNUnattended(0)

			'Deallocate the Error Handling Network Component and 
			'run the shut-down feature since this is not a remote component. 
			oCEH.Shutdown()
			oCEH = Nothing

		Catch oEx As SyvoRixException

			' A bare Throw rethrows the same exception object with its original stack trace, so
			' the caller of HandleCommand sees where it was raised.
			Throw

		Catch oEx As Exception

			ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.RemoveLineNumbers", oEx)

		End Try

	End Sub ' RemoveLineNumbers

    ''' <summary>
    ''' Encloses the current selection using the default template by passing False to
    ''' EncloseSelectionInTryCatch; the specific variant below passes True. It has no re-entrancy
    ''' flag and does not call DoEvents.
    ''' </summary>
    Private Sub EncloseSelectionInDefaultTryCatch()																		' EncloseSelectionInDefaultTryCatch

        Dim oEH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling

        '->With auto data type node, hide the intellisense window
        Try
            ' The hide call sits in its own empty Try, so any failure there never stops the
            ' command. That includes g_oTextSuggest being Nothing.
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try                                                                                     ' Enclose selected code blocks with default Try..Catch block

            If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then

                StdNoDocActiveMessage()

            Else

                ' A new ErrorHandling object is built for every command from the IDE, settings,
                ' database server and window handler globals. It is released right after its
                ' single call.
                oEH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, _
                            g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEH.EncloseSelectionInTryCatch(False)
                oEH = Nothing

            End If

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.EncloseSelectionInDefaultTryCatch", oEx)

        End Try

    End Sub ' EncloseSelectionInDefaultTryCatch


    ''' <summary>
    ''' Same flow as the default variant, with two additions: the m_bInProcessTC1 guard and a
    ''' DoEvents call before the document check.
    ''' </summary>
    Private Sub EncloseSelectionInSpecificTryCatch()																	' EncloseSelectionInSpecificTryCatch

        Dim oEH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling

        '->With auto data type node, hide the intellisense window
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        ';2/20/05;Integration Attempt;If currently processing the insert template form then exit immediately
        If m_bInProcessTC1 Then Exit Sub

        Try

            ' The flag is set before DoEvents because DoEvents can dispatch another click to this
            ' handler while this one is still running, and that nested call must meet the check
            ' above. The check sits before the Try, so its Exit Sub does not run the Finally.
            m_bInProcessTC1 = True

            'Allow the UI to refresh
            Application.DoEvents()

            If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then

                StdNoDocActiveMessage()

            Else

                oEH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, _
                            g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                ' True selects the specific-template path of EncloseSelectionInTryCatch.
                oEH.EncloseSelectionInTryCatch(True)
                oEH = Nothing

            End If

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.EncloseSelectionInSpecificTryCatch", oEx)

        Finally

            ';2/20/05;Integration Attempt;Set re-entrancy flag to default
            m_bInProcessTC1 = False

        End Try

    End Sub ' EncloseSelectionInSpecificTryCatch


    ''' <summary>
    ''' Opens the templates manager. Unlike the enclose handlers it makes no document check, so it
    ''' can run with no document open. It uses the same order of steps as
    ''' EncloseSelectionInSpecificTryCatch: set the flag, call DoEvents, do the work, then clear the
    ''' flag in Finally. Its flag is m_bInProcessTC3.
    ''' </summary>
    Private Sub TryCatchTemplatesManager()																	' TryCatchTemplatesManager
        ';1/30/05;Integration Attempt;Add this procedure

        Dim oEH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling

        '->With auto data type node, hide the intellisense window
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        ';2/20/05;Integration Attempt;If currently processing the insert template form then exit immediately
        If m_bInProcessTC3 Then Exit Sub

        ' The guard check above sits outside this Try, so a rejected second call does not clear
        ' the flag that the running call still holds.
        Try
            m_bInProcessTC3 = True

            'Allow the UI to refresh
            Application.DoEvents()

            oEH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, _
                        g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
            oEH.OpenTryCatchTemplatesManager()
            oEH = Nothing

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.TryCatchTemplatesManager", oEx)

        Finally

            'Set re-entrancy flag to default
            m_bInProcessTC3 = False

        End Try

    End Sub ' TryCatchTemplatesManager


	''' <summary>
	''' Runs the bulk insert over a project. The flag is set before the open-project check, so the
	''' Exit Sub taken when no project is open still goes through the Finally. That Finally clears
	''' the flag and calls Timers_StartIfNecessary on every path out of the Try.
	''' </summary>
	Private Sub InsertTryCatchBulk()																				' InsertTryCatchBulk_Menu

		Dim BPH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor

		'Try to hide the IS window
		Try
			If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
		Catch
		End Try

		' Checked outside the Try, so a rejected second call leaves the running call's flag set.
		If m_bInInsertBulk Then Exit Sub

		Try
			m_bInInsertBulk = True

			'Make sure there is an active solution
			If IsProjectOpen(g_dteMain) = False Then Exit Sub

			' Timers_FullStop and Timers_StartIfNecessary take the same (False, True, False)
			' arguments here and in the two remove handlers. Keep each stop and restart pair
			' matching if either one changes.
			BPH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, _
						g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)

			'Suspend the background timers. Timer will be restored at the 'Finally' block
			Timers_FullStop(False, True, False)

			BPH.Insert()

		Catch oEx As SyvoRixException

			Throw

		Catch oEx As Exception

			ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.InsertTryCatchBulk_Menu", oEx)

		Finally

			'Reset re-entrancy flag to default
			m_bInInsertBulk = False

			'Reset the background timers
			Timers_StartIfNecessary(False, True, False)

		End Try

	End Sub ' InsertTryCatchBulk_Menu


	''' <summary>
	''' Insert command from the code window. It checks for an active Visual Basic document instead
	''' of an open project, takes no re-entrancy flag and leaves the background timers running,
	''' unlike InsertTryCatchBulk.
	''' </summary>
	Private Sub InsertTryCatchBlocks_CW()																				' InsertTryCatchBlocks_CW

		Dim BPH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor

		'Try to hide the IS window
		Try
			If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
		Catch
		End Try

		Try

			'Check if there is an available active document and if it is supported
			If IsActiveDocumentLanguageSupported(g_dteMain, CodeSMART2008_2K3.Globals.ELanguageType.eltVBasic) = False Then
				StdNoDocActiveMessage()
				Exit Sub
			End If

			BPH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, _
						g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)

			BPH.InsertUnattended()

		Catch oEx As SyvoRixException

			Throw

		Catch oEx As Exception

			ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.InsertTryCatchBlocks_CW", oEx)

		End Try

	End Sub ' InsertTryCatchBlocks_CW


    ''' <summary>
    ''' Bulk removal counterpart of InsertTryCatchBulk. It has the same open-project check and the
    ''' same timer stop and restart, but no re-entrancy flag, so nothing here blocks a second click
    ''' while Remove is running.
    ''' </summary>
    Private Sub RemoveTryCatchBulk()																				' RemoveTryCatchBulk_Menu

        Dim BPH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor

        'Try to hide the IS window
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            'Make sure there is an active solution
            If IsProjectOpen(g_dteMain) = False Then Exit Sub

            BPH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, _
                        g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)

            'Suspend the background timers. Timer will be restored at the 'Finally' block
            Timers_FullStop(False, True, False)

            BPH.Remove()

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.RemoveTryCatchBulk_Menu", oEx)

        Finally

            'Reset the background timers
            Timers_StartIfNecessary(False, True, False)

        End Try

    End Sub ' RemoveTryCatchBulk_Menu


    ''' <summary>
    ''' Removal from the code window. Unlike InsertTryCatchBlocks_CW it checks only for an open
    ''' project, not an active document. It stops the timers before RemoveUnattended and restarts
    ''' them in the Finally.
    ''' </summary>
    Private Sub RemoveTryCatchBulk_CW()																					' RemoveTryCatchBulk_CW

        Dim BPH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor

        'Try to hide the IS window
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            'Make sure there is an active solution
            If IsProjectOpen(g_dteMain) = False Then Exit Sub

            BPH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, _
                        g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)

            'Suspend the background timers. Timer will be restored at the 'Finally' block
            Timers_FullStop(False, True, False)

            BPH.RemoveUnattended()

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.RemoveTryCatchBulk_CW", oEx)

        Finally

            'Reset the background timers
            Timers_StartIfNecessary(False, True, False)

        End Try

    End Sub ' RemoveTryCatchBulk_CW


    ''' <summary>
    ''' Encloses each selected line using the default template by passing False to
    ''' EncloseEachLineInTryCatch. It uses no guard flag and no DoEvents.
    ''' </summary>
    Private Sub EncloseEachLineInDefaultTryCatch_Menu()																'EncloseEachLineInDefaultTryCatch

        Dim oEH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling

        '->With auto data type node, hide the intellisense window
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then

                StdNoDocActiveMessage()

            Else

                oEH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, _
                            g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEH.EncloseEachLineInTryCatch(False)
                oEH = Nothing

            End If

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.EncloseEachLineInDefaultTryCatch_Menu", oEx)

        End Try

    End Sub ' EncloseEachLineInDefaultTryCatch_Menu


    ''' <summary>
    ''' The specific-template variant of the each-line command. It is guarded by m_bInProcessELTC2
    ''' and calls EncloseEachLineInTryCatch with True.
    ''' </summary>
    Private Sub EncloseEachLineInSpecificTryCatch_Menu()																'EncloseEachLineInSpecificTryCatch


        Dim oEH As SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling

        '->With auto data type node, hide the intellisense window
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try                                                                                     'Enclose Each Line in Try..Catch with specific error handler

            ';2/20/05;Integration Attempt;If currently processing the insert template form then exit immediately
            If m_bInProcessELTC2 Then Exit Sub
            ' The guard check just above sits inside the Try, so when it exits early the Finally
            ' still runs and sets m_bInProcessELTC2 to False.
            m_bInProcessELTC2 = True

            If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then

                StdNoDocActiveMessage()

            Else

                oEH = New SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, _
                            g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEH.EncloseEachLineInTryCatch(True)
                oEH = Nothing

            End If

        Catch oEx As SyvoRixException

            Throw

        Catch oEx As Exception

            ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrErrorHandling.EncloseEachLineInSpecificTryCatch_Menu_", oEx)

        Finally

            ';2/20/05;Integration Attempt;Set re-entrancy flag to default
            m_bInProcessELTC2 = False

        End Try

    End Sub ' EncloseEachLineInSpecificTryCatch_Menu_


#End Region

#Region "Obsolete Commands Visibility"

	''' <summary>
	''' Shows or hides the two line-number items in the 'Try...Catch' popup according to the ShowLN
	''' setting under Settings\Toolbars. With the default of 0, CBool gives False and the items are
	''' hidden; any nonzero value shows them. Only those two command names are touched, and the
	''' search stops at the first popup control whose accName matches.
	''' </summary>
	Public Sub ShowHideObsoleteCommands(ByVal oDTE As EnvDTE.DTE, ByVal oAddin As EnvDTE.AddIn, ByVal cbMain As CommandBar)

		Dim bShowLN As Boolean
		Dim oCtrl, oButton As CommandBarControl
		Dim oTcPopup As CommandBarPopup

		' On Error Resume Next skips any statement that fails and carries on with the next one.
		' For example, a failed settings read leaves bShowLN at its default False, so the items
		' end up hidden.
		On Error Resume Next

		If cbMain Is Nothing Then Exit Sub

		'Read the line numbers commands visibility setting
		bShowLN = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowLN", 0))

		For Each oButton In cbMain.Controls
			If oButton.accName = "'Try...Catch' Exception Blocks" And oButton.Type = MsoControlType.msoControlPopup Then
				oTcPopup = CType(oButton, CommandBarPopup)
				For Each oCtrl In oTcPopup.Controls
					' Items are matched by command name rather than by caption, so a changed
					' caption does not stop the toggle.
					Select Case Globals.CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oCtrl)
						Case "InsertLineNumbers", "RemoveLineNumbers"
							oCtrl.Visible = bShowLN
					End Select
				Next
				Exit For
			End If
		Next

	End Sub ' ShowHideObsoleteCommands

#End Region

#Region "CodeSMART 2007 Initial Beta2 Update Code"

	'This is a temporary upgrade fix to beta 2
	Public Sub CodeSMART2007Beta2Update(ByVal cbMain As CommandBar)

		' Registers the two line-number commands and adds their buttons to the existing
		' 'Try...Catch' popup on cbMain. The popup is found by accName, the same way
		' ShowHideObsoleteCommands finds it.
		Dim button As CommandBarControl
		Dim oTcPopup As CommandBarPopup

		Try

			Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertLineNumbers", _
										"Insert &Line Numbers...", _
										"Inserts Line Numbers at a specified scope", , "")

			Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveLineNumbers", _
										"Remo&ve Line Numbers...", _
										"Removes Line Numbers from a specified scope", , "")

			For Each button In cbMain.Controls
				If button.accName = "'Try...Catch' Exception Blocks" And button.Type = MsoControlType.msoControlPopup Then
					oTcPopup = CType(button, CommandBarPopup)
					Exit For
				End If
			Next

			' If no control matched, oTcPopup is still Nothing and this line throws. The empty
			' Catch then ends the method silently, with the two commands registered but no buttons
			' added. A Nothing cbMain ends the method the same way, one step earlier at the For
			' Each.
			Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oTcPopup.CommandBar, _
										"InsertLineNumbers", _
										"Insert &Line Numbers...", _
										"Inserts Line Numbers at a specified scope", , , True, MsoButtonStyle.msoButtonIconAndCaption)

			Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oTcPopup.CommandBar, _
										"RemoveLineNumbers", _
										"Remo&ve Line Numbers...", _
										"Removes Line Numbers from a specified scope", , , False, MsoButtonStyle.msoButtonIconAndCaption)

		Catch  oEx As Exception

		End Try

	End Sub ' CodeSMART2007Beta2Update


#End Region

End Class ' CBrErrorHandling
End Namespace
