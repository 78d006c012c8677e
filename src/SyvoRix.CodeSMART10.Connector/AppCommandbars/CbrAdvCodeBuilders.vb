' Registers ten code-generation wizard commands with the IDE, lays them out in two popup menus
' under a parent command bar (one set-up for the menu and one for the toolbar), and routes each
' command name to a handler. HandleCommand is the entry point: it checks a license-style setting,
' then selects a private handler by the exact command string. Each handler checks for an open
' project, then an active text editor, then the active document's language, and only then builds
' an AdvCodeBuildersEngine. It calls Init with the shared global objects, runs one wizard method,
' and calls Shutdown. Command name strings are the link between buttons, registered commands and
' dispatch cases.
Imports System.Runtime.InteropServices
Imports Microsoft

Imports SyvoRix.CodeSMART10.AdvCodeBuilders
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.CodeBuilders

Namespace AppCommandbars
	''' <summary>
	''' Class CbrAdvCodeBuilders is the class that processes all commands and 
	''' commandbars belonging to AppCommandBarId.AdvCodeBuilders.
	''' </summary>
	Friend Class CbrAdvCodeBuilders

		''' <summary>
		''' Setup the commandbar in the menu.
		''' </summary>
		''' <param name="ParentCommandbar">A parent commandbar.</param>
		''' <remarks></remarks>
		Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
			' One variable holds the current popup. It is reassigned when the second popup is
			' created, so the order of the calls decides which popup each button lands in.
			Dim suboCbrTools As Microsoft.VisualStudio.CommandBars.CommandBar

			suboCbrTools = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "Insert &Special Class", True)
			' The second string is the command name; HandleCommand matches it exactly. Renaming it
			' here without renaming it in UISetup_AddCommands and in the Select Case would leave
			' the button unrouted.
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertCustomAttributeClass", "Insert Custom Attribute Class", "Open the 'Insert Custom Attribute Class' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertCustomExceptionClass", "Insert Custom Exception Class", "Open the 'Insert Custom Exception Class' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertCustomFormatterClass", "Insert Custom Formatter Class", "Open the 'Insert Custom Formatter Class' wizard")
			' The extra trailing True is passed only for some buttons, here and below. Its meaning
			' lives in CommandbarGlobals.AddButton, and the argument list skips one optional
			' parameter to reach it.
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertStronglyTypedCollectionClass", "Insert Strongly Typed Collection Class", "Open the 'Insert Strongly Typed Collection Class' wizard", , True)
			' From here on, suboCbrTools points at the second popup, so every following button is
			' added under "Implement Advanced Code" rather than the first popup.
			suboCbrTools = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "Implement &Advanced Code")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementInterface", "Implement Interface", "Open the 'Implement Interface' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementObjectConstructionAndDestruction", "Implement Object Construction and Destruction", "Open the 'Implement Object Construction and Destruction' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementCommonObjectOperations", "Implement Common Object Operations", "Open the 'Implement Common Object Operations' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementMemberOverride", "Implement Member Override", "Open the 'Implement Member Override' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementObjectSerializationAndDeserialization", "Implement Object Serialization and Deserialization", "Open the 'Implement Object Serialization and Deserialization' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementCSharpEventDefinitionCode", "Implement C# Event Definition Code", "Open the 'Implement C# Event Definition Code' wizard")
		End Sub

		''' <summary>
		''' Add this plug-in's commands.
		''' </summary>
		''' <remarks></remarks>
		Public Sub UISetup_AddCommands()
			' Registers the same ten command names, with the same captions and tooltips as the
			' menu buttons. These names are the strings HandleCommand dispatches on, so the three
			' lists must stay in step when a command is added or renamed.
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertCustomAttributeClass", "Insert Custom Attribute Class", "Open the 'Insert Custom Attribute Class' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertCustomExceptionClass", "Insert Custom Exception Class", "Open the 'Insert Custom Exception Class' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertCustomFormatterClass", "Insert Custom Formatter Class", "Open the 'Insert Custom Formatter Class' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertStronglyTypedCollectionClass", "Insert Strongly Typed Collection Class", "Open the 'Insert Strongly Typed Collection Class' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ImplementInterface", "Implement Interface", "Open the 'Implement Interface' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ImplementObjectConstructionAndDestruction", "Implement Object Construction and Destruction", "Open the 'Implement Object Construction and Destruction' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ImplementCommonObjectOperations", "Implement Common Object Operations", "Open the 'Implement Common Object Operations' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ImplementMemberOverride", "Implement Member Override", "Open the 'Implement Member Override' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ImplementObjectSerializationAndDeserialization", "Implement Object Serialization and Deserialization", "Open the 'Implement Object Serialization and Deserialization' wizard")
			CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ImplementCSharpEventDefinitionCode", "Implement C# Event Definition Code", "Open the 'Implement C# Event Definition Code' wizard")
		End Sub

		''' <summary>
		''' Setup the commandbar in the toolbar.
		''' </summary>
		''' <param name="ParentCommandbar">A parent commandbar.</param>
		''' <remarks></remarks>
		Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
			' Same layout pattern as the menu set-up: one variable is reused for both popups, and
			' call order decides placement.
			Dim suboCbrTools As Microsoft.VisualStudio.CommandBars.CommandBar

			' The toolbar variant uses shorter captions than the menu variant. Command names and
			' tooltips are unchanged, so the same HandleCommand cases serve both.
			suboCbrTools = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "New Class", True)
			' "InsertNewClass" is the one button here whose name is not among the names passed to
			' AddCommand above or matched in HandleCommand below.
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertNewClass", "Simple Class", "Open the 'Insert New Class' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertCustomAttributeClass", "Custom Attribute Class", "Open the 'Insert Custom Attribute Class' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertCustomExceptionClass", "Custom Exception Class", "Open the 'Insert Custom Exception Class' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertCustomFormatterClass", "Custom Formatter Class", "Open the 'Insert Custom Formatter Class' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "InsertStronglyTypedCollectionClass", "Strongly Typed Collection Class", "Open the 'Insert Strongly Typed Collection Class' wizard", , True)
			' Reassigning starts the second toolbar popup. Buttons below belong to it, in the
			' order they are added.
			suboCbrTools = CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "Implement", True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementInterface", "Interface", "Open the 'Implement Interface' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementObjectConstructionAndDestruction", "Object Construction and Destruction", "Open the 'Implement Object Construction and Destruction' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementCommonObjectOperations", "Common Object Operations", "Open the 'Implement Common Object Operations' wizard")
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementMemberOverride", "Member Override", "Open the 'Implement Member Override' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementObjectSerializationAndDeserialization", "Object Serialization and Deserialization", "Open the 'Implement Object Serialization and Deserialization' wizard", , True)
			CommandbarGlobals.AddButton(g_dteMain, g_addinMain, suboCbrTools, "ImplementCSharpEventDefinitionCode", "C# Event Definition Code", "Open the 'Implement C# Event Definition Code' wizard")
		End Sub

		''' <summary>
		''' Run a command.
		''' </summary>
		''' <param name="CmdName">Name of the command to be run.</param>
		''' <returns>True if the command name can be handled, False otherwise.</returns>
		''' <remarks></remarks>
		Public Function HandleCommand(ByVal CmdName As String) As Boolean
			' When this setting's LastApiError reads 0, no wizard runs: a warning is shown and
			' False is returned for every command name, including ones this class knows.
			If g_oAppSettings_HKLM.LastApiError = 0 Then
				' A new warning object is created on each blocked call; nothing is cached between
				' calls.
				Dim oCSuppGlobal As New DraraRen.CSuppGlobalClass
				oCSuppGlobal.ShowWarning()
				Return False
			End If

			' The result is set to True before dispatch, so a recognized name returns True even
			' when its handler exits early at a guard or reports a caught exception.
			HandleCommand = True

			' Each case string must equal a command name registered above. Several handler and
			' engine method names are abbreviations of the command name, for example
			' "ImplementObjectSerializationAndDeserialization" maps to ImplementObjSerDeser.
			Select Case CmdName
				Case "ImplementInterface" : ImplementInterface()
				Case "ImplementObjectConstructionAndDestruction" : ImplementObjConstrDestr()
				Case "ImplementCommonObjectOperations" : ImplementCommonObjOps()
				Case "ImplementMemberOverride" : ImplementMemberOverride()
				Case "ImplementObjectSerializationAndDeserialization" : ImplementObjSerDeser()
				Case "ImplementCSharpEventDefinitionCode" : ImplementCsEventDefCode()

				Case "InsertCustomAttributeClass" : InsertCustomAttributeClass()
				Case "InsertCustomExceptionClass" : InsertCustomExceptionClass()
				Case "InsertCustomFormatterClass" : InsertCustomFormatterClass()
				' The strongly typed collection command maps to InsertCollClass, which calls the
				' engine's InsertCollectionClass.
				Case "InsertStronglyTypedCollectionClass" : InsertCollClass()

				' Any other name returns False, telling the caller this class did not handle it.
				Case Else
					HandleCommand = False
			End Select
		End Function

		''' <summary>
		''' Open the 'Implement Interface' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub ImplementInterface()
			' Static makes this one variable persist across calls for the life of this instance,
			' separate from every other handler's copy. This code never assigns it; it is only
			' passed to Init.
			Static nCommandId As Integer
			Try
				' Guards run in a fixed order: project, then editor window type, then language.
				' With no open project the method returns silently, with no message.
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				' Only a text document window passes. Any other active window type, such as a
				' designer, shows the standard message and stops.
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				' Only C# documents pass. The same message is shown as for a non-text window, so
				' the user does not see which check failed.
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' A fresh engine is created per invocation, so no wizard state carries over
				' between runs except through the shared globals and the static command id.
				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				' Init receives the IDE and add-in objects, both settings stores, the database
				' server, workspace, window handler and this handler's command id. Init must run
				' before the wizard method.
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				oAdvCodeBuilders.ImplementInterface()

				' Shutdown is called once the wizard method returns, before the reference is
				' dropped.
				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementInterface", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Implement Common Object Operations' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub ImplementCommonObjOps()
			' Per-handler static id, kept apart from the one in ImplementInterface and passed to
			' Init the same way.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				' Engine method name differs from the command name
				' "ImplementCommonObjectOperations".
				oAdvCodeBuilders.ImplementCommonObjectOps()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementCommonObjOps", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Insert Custom Attribute Class' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub InsertCustomAttributeClass()
			' Same guard-engine-shutdown sequence as ImplementInterface; only the wizard method
			' called differs.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				oAdvCodeBuilders.InsertCustomAttributeClass()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomAttributeClass", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Insert Custom Formatter Class' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub InsertCustomFormatterClass()
			' Own static id, passed to Init; it is never set in this class.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				oAdvCodeBuilders.InsertCustomFormatterClass()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomFormatterClass", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Implement Object Serialization and Deserialization' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub ImplementObjSerDeser()
			' The command "ImplementObjectSerializationAndDeserialization" lands here through
			' HandleCommand.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				' A single engine call, ImplementObjectSerialization, serves the whole
				' serialization and deserialization command.
				oAdvCodeBuilders.ImplementObjectSerialization()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementObjSerDeser", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Implement Object Construction and Destruction' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub ImplementObjConstrDestr()
			' The command "ImplementObjectConstructionAndDestruction" lands here.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				' A single engine call, ImplementObjectConstruction, serves the whole construction
				' and destruction command.
				oAdvCodeBuilders.ImplementObjectConstruction()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementObjConstrDestr", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Insert Strongly Typed Collection Class' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub InsertCollClass()
			' Handles "InsertStronglyTypedCollectionClass"; the shortened method name is the only
			' link to it, through the Select Case.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				oAdvCodeBuilders.InsertCollectionClass()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCollClass", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Insert Custom Exception Class' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub InsertCustomExceptionClass()
			' Same pattern; the exception-class wizard needs the same C# text editor as the other
			' wizards.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				oAdvCodeBuilders.InsertCustomExceptionClass()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomExceptionClass", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Implement C# Event Definition Code' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub ImplementCsEventDefCode()
			' Own static id, passed to Init like the others.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					' Unlike every other handler, this one passes True to StdNoDocActiveMessage,
					' for both the window check and the language check. The effect of that flag is
					' defined in StdNoDocActiveMessage.
					StdNoDocActiveMessage(True)
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage(True)
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				' The engine method is ImplementCSharpEventDefinition, reached from the command
				' "ImplementCSharpEventDefinitionCode".
				oAdvCodeBuilders.ImplementCSharpEventDefinition()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementCsEventDefCode", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Implement Member Override' wizard.
		''' </summary>
		''' <remarks></remarks>
		Private Sub ImplementMemberOverride()
			' Handles "ImplementMemberOverride"; the method name equals the command name, as does
			' the engine call.
			Static nCommandId As Integer
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				Dim oAdvCodeBuilders As New AdvCodeBuildersEngine
				oAdvCodeBuilders.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, nCommandId)

				oAdvCodeBuilders.ImplementMemberOverride()

				oAdvCodeBuilders.Shutdown()
				oAdvCodeBuilders = Nothing
			Catch ex As SyvoRixException
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementMemberOverride", ex)
			End Try
		End Sub

		''' <summary>
		''' Open the 'Insert New Class' wizard from Toolbar.
		''' </summary>
		''' <remarks></remarks>
		Private Sub InsertSimpleClass_Toolbar()
			' Unlike the handlers above, this one keeps no static command id and does not use
			' AdvCodeBuildersEngine.
			Try
				If IsProjectOpen(g_dteMain) = False Then Exit Sub
				If g_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' The CodeBuilders object gets everything through its constructor: the IDE,
				' add-in, both settings stores, database server and workspace. It gets no window
				' handler and no command id, and there is no Init or Shutdown step.
				Dim oCodeBuilders As New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
				' InsertClass runs right after construction. The object is then left to go out of
				' scope without any explicit cleanup call.
				oCodeBuilders.InsertClass()
			Catch ex As SyvoRixException
				' The error handling matches the other handlers: the product's own exceptions are
				' rethrown, and all others are reported and swallowed.
				Throw
			Catch ex As Exception
				ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertSimpleClass_Toolbar", ex)
			End Try
		End Sub

	End Class


End Namespace
