' Adds the add-in's menu entries, command registrations and toolbar popups for the class-insertion
' and code-implementation wizards, and sends a command name to the matching wizard.
' UISetup_AddToMenu, UISetup_AddCommands and UISetup_AddToToolbar each pass command names to
' CmbUtils, and HandleCommand maps those same names to private wrappers. Each of the ten
' dispatched wrappers first checks g_oAppSettings_HKLM.LastApiError and raises its own call
' counter and tick value. It then checks for an open project and a text document in an accepted
' language. Last, it runs a new AdvCodeBuildersEngine through Init, one wizard call and Shutdown.
' The per-wizard counters and tick values are the only state kept between calls, and each tick
' value is passed to Init.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports System.Reflection

Imports Microsoft.VisualStudio.CommandBars

Imports SyvoRix.CodeSMART2008_2K5.AdvCodeBuilders
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Globals

Namespace AppCommandbars

	''' <summary>
	''' Holds one call counter and one tick value per wizard as instance fields starting at zero, so
	''' they only build up while the same instance handles successive commands.
	''' </summary>
	Friend Class CbrAdvCodeBuilders

		''' <summary>
		''' Per-wizard call counters. Each is raised on every run that gets past the LastApiError
		''' check, including runs that then stop because no project or text document is open. Each
		''' counter only controls its own tick field below.
		''' </summary>
		Dim m_async_cnt_ImplIface As Integer
		Dim m_async_cnt_ImplObjConstrDestr As Integer
		Dim m_async_cnt_ImplComObjOps As Integer
		Dim m_async_cnt_ImplMemberOverride As Integer
		Dim m_async_cnt_ImplObjSerDeser As Integer
		Dim m_async_cnt_ImplCsEventDefCode As Integer
		Dim m_async_cnt_InsClsCustAttr As Integer
		Dim m_async_cnt_InsClsCustExcp As Integer
		Dim m_async_cnt_InsClsCustFormatter As Integer
		Dim m_async_cnt_InsClsColl As Integer
		''' <summary>
		''' Per-wizard values passed to AdvCodeBuildersEngine.Init. Each starts at 0 and rises by 10
		''' from the third counted call, stopping at 30. Calls 1 and 2 give 0, call 3 gives 10, call
		''' 4 gives 20, and call 5 and later give 30. m_ticks_ImplObjJobs serves the
		''' construction/destruction wizard and m_ticks_InsClsCustForm serves the formatter wizard.
		''' </summary>
		Dim m_ticks_ImplIface As Integer
		Dim m_ticks_ImplObjJobs As Integer
		Dim m_ticks_ImplComObjOps As Integer
		Dim m_ticks_ImplMemberOverride As Integer
		Dim m_ticks_ImplObjSerDeser As Integer
		Dim m_ticks_ImplCsEventDefCode As Integer
		Dim m_ticks_InsClsCustAttr As Integer
		Dim m_ticks_InsClsCustExcp As Integer
		Dim m_ticks_InsClsCustForm As Integer
		Dim m_ticks_InsClsColl As Integer

		''' <summary>
		''' Adds two popups under ParentCommandbar: 'Insert Special Class' with four buttons and
		''' 'Implement Advanced Code' with six. A button's command name must match a Case in
		''' HandleCommand for a click to reach a wizard. Optional AddButton arguments are
		''' positional, so the empty slots before a trailing True keep it in the same parameter each
		''' time.
		''' </summary>
		Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

			Dim oCmbAdvCodeBuilders As CommandBar
			Dim oCmbAdvGenCodeBuilders As CommandBar

			' Module-Level menu 'Insert Special Class'
			'========================================================================================================
			oCmbAdvGenCodeBuilders = _
				CmbUtils.AddPopupMenu( _
						g_dteMain, ParentCommandbar, _
						"Insert &Special Class", "AXCS135", True)

			' Insert Special Class
			'--------------------------------------------------------------------------------
			' InsertCustomAttributeClass
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvGenCodeBuilders, _
					"InsertCustomAttributeClass", _
					"Insert Custom Attribute Class", _
					"Opens the 'Insert Custom Attribute Class' wizard")

			' InsertCustomExceptionClass
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvGenCodeBuilders, _
					"InsertCustomExceptionClass", _
					"Insert Custom Exception Class", _
					"Opens the 'Insert Custom Exception Class' wizard", _
					EResImage.eciInsertCustomExceptionClass)

			' InsertCustomFormatterClass
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvGenCodeBuilders, _
					"InsertCustomFormatterClass", _
					"Insert Custom Formatter Class", _
					"Opens the 'Insert Custom Formatter Class' wizard")

			' InsertCollClass
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvGenCodeBuilders, _
					"InsertStronglyTypedCollectionClass", _
					"Insert Strongly Typed Collection Class", _
					"Opens the 'Insert Strongly Typed Collection Class' wizard", _
					EResImage.eciCodeLibraryFolder, , True)

			' Module-Level menu 'Implement Advanced Code'
			'========================================================================================================
			oCmbAdvCodeBuilders = _
				CmbUtils.AddPopupMenu( _
						g_dteMain, ParentCommandbar, _
						"Implement &Advanced Code", "AXCS138")

			' Advanced Code Builders
			'--------------------------------------------------------------------------------
			' ImplementInterface
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementInterface", _
					"Implement Interface", _
					"Opens the 'Implement Interface' wizard", _
					EResImage.eciImplementInterface)

			' ImplementObjectConstructionAndDestruction
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementObjectConstructionAndDestruction", _
					"Implement Object Construction and Destruction", _
					"Opens the 'Implement Object Construction and Destruction' wizard", , , True)

			' ImplementCommonObjectOperations
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementCommonObjectOperations", _
					"Implement Common Object Operations", _
					"Opens the 'Implement Common Object Operations' wizard")

			' ImplementMemberOverride
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementMemberOverride", _
					"Implement Member Override", _
					"Opens the 'Implement Member Override' wizard", , , True)

			' ImplementObjectSerializationAndDeserialization
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementObjectSerializationAndDeserialization", _
					"Implement Object Serialization and Deserialization", _
					"Opens the 'Implement Object Serialization and Deserialization' wizard", , , True)

			' ImplementCSharpEventDefinitionCode
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementCSharpEventDefinitionCode", _
					"Implement C# Event Definition Code", _
					"Opens the 'Implement C# Event Definition Code' wizard", _
					EResImage.eciImplementCSharpEventDefinition)

		End Sub 'UISetup_AddToMenu

		''' <summary>
		''' Registers the same ten command names with the host without placing any buttons, so
		''' HandleCommand can be reached by name. Texts and images match the menu buttons, but none
		''' of the trailing True flags used in UISetup_AddToMenu are passed here.
		''' </summary>
		Public Sub UISetup_AddCommands()

			' InsertSpecialClass
			'--------------------------------------------------------------------------------
			' InsertCustomAttributeClass
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"InsertCustomAttributeClass", _
					"Insert Custom Attribute Class", _
					"Opens the 'Insert Custom Attribute Class' wizard")

			' InsertCustomExceptionClass
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"InsertCustomExceptionClass", _
					"Insert Custom Exception Class", _
					"Opens the 'Insert Custom Exception Class' wizard", _
					EResImage.eciInsertCustomExceptionClass)

			' InsertCustomFormatterClass
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"InsertCustomFormatterClass", _
					"Insert Custom Formatter Class", _
					"Opens the 'Insert Custom Formatter Class' wizard")

			' InsertStronglyTypedCollectionClass
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"InsertStronglyTypedCollectionClass", _
					"Insert Strongly Typed Collection Class", _
					"Opens the 'Insert Strongly Typed Collection Class' wizard", _
					EResImage.eciCodeLibraryFolder)

			' ImplementInterface
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"ImplementInterface", _
					"Implement Interface", _
					"Opens the 'Implement Interface' wizard", _
					EResImage.eciImplementInterface)

			' ImplementObjectConstructionAndDestruction
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"ImplementObjectConstructionAndDestruction", _
					"Implement Object Construction and Destruction", _
					"Opens the 'Implement Object Construction and Destruction' wizard")

			' ImplementCommonObjectOperations
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"ImplementCommonObjectOperations", _
					"Implement Common Object Operations", _
					"Opens the 'Implement Common Object Operations' wizard")

			' ImplementMemberOverride
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"ImplementMemberOverride", _
					"Implement Member Override", _
					"Opens the 'Implement Member Override' wizard")

			' ImplementObjectSerializationAndDeserialization
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"ImplementObjectSerializationAndDeserialization", _
					"Implement Object Serialization and Deserialization", _
					"Opens the 'Implement Object Serialization and Deserialization' wizard")

			' ImplementCSharpEventDefinitionCode
			CmbUtils.AddCommand( _
					g_dteMain, g_addinMain, _
					"ImplementCSharpEventDefinitionCode", _
					"Implement C# Event Definition Code", _
					"Opens the 'Implement C# Event Definition Code' wizard", _
					EResImage.eciImplementCSharpEventDefinition)

		End Sub 'UISetup_AddCommands

		''' <summary>
		''' Adds the toolbar's 'New Class' and 'Implement' popups. These reuse the wizard command
		''' names with shorter captions and put an extra InsertNewClass button first.
		''' UISetup_AddCommands does not register InsertNewClass, and it is not among the cases in
		''' HandleCommand.
		''' </summary>
		Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

			Dim oCmbNewClass As CommandBar
			Dim oCmbAdvCodeBuilders As CommandBar

			' Toolbar
			' New...
			oCmbNewClass = _
				CmbUtils.AddPopupMenu( _
						g_dteMain, ParentCommandbar, _
						"New Class", "B_3", True)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbNewClass, _
					"InsertNewClass", _
					"Simple Class", _
					"Opens the 'Insert New Class' wizard", _
					EResImage.eciInsertClass)

			' On the toolbar the trailing True goes on the custom attribute button, while the
			' menu's button for the same command gets none.
			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbNewClass, _
					"InsertCustomAttributeClass", _
					"Custom Attribute Class", _
					"Opens the 'Insert Custom Attribute Class' wizard", , , True)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbNewClass, _
					"InsertCustomExceptionClass", _
					"Custom Exception Class", _
					"Opens the 'Insert Custom Exception Class' wizard", _
					EResImage.eciInsertCustomExceptionClass)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbNewClass, _
					"InsertCustomFormatterClass", _
					"Custom Formatter Class", _
					"Opens the 'Insert Custom Formatter Class' wizard")

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbNewClass, _
					"InsertStronglyTypedCollectionClass", _
					"Strongly Typed Collection Class", _
					"Opens the 'Insert Strongly Typed Collection Class' wizard", _
					EResImage.eciCodeLibraryFolder, , True)

			' Implement...
			oCmbAdvCodeBuilders = _
				CmbUtils.AddPopupMenu( _
						g_dteMain, ParentCommandbar, _
						"Implement", "B_4", True)

			' Both toolbar popups are created with True as the last AddPopupMenu argument, while
			' the menu's 'Implement Advanced Code' popup is created without it.
			CmbUtils.AddButton( _
				g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
				"ImplementInterface", _
				"Interface", _
				"Opens the 'Implement Interface' wizard", _
				EResImage.eciImplementInterface)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementObjectConstructionAndDestruction", _
					"Object Construction and Destruction", _
					"Opens the 'Implement Object Construction and Destruction' wizard", , , True)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementCommonObjectOperations", _
					"Common Object Operations", _
					"Opens the 'Implement Common Object Operations' wizard")

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementMemberOverride", _
					"Member Override", _
					"Opens the 'Implement Member Override' wizard", , , True)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementObjectSerializationAndDeserialization", _
					"Object Serialization and Deserialization", _
					"Opens the 'Implement Object Serialization and Deserialization' wizard", , , True)

			CmbUtils.AddButton( _
					g_dteMain, g_addinMain, oCmbAdvCodeBuilders, _
					"ImplementCSharpEventDefinitionCode", _
					"C# Event Definition Code", _
					"Opens the 'Implement C# Event Definition Code' wizard", _
					EResImage.eciImplementCSharpEventDefinition)

		End Sub 'UISetup_AddToToolbar

		''' <summary>
		''' Copies the shared HKCU settings reference into a local and clears the local again. No
		''' setting and no command bar control is changed here.
		''' </summary>
		Public Sub SetToolbarButtonsVisibility()

			Dim oAppSettings_HKCU As CyvaTor.CAppSettings = g_oAppSettings_HKCU

			oAppSettings_HKCU = Nothing

		End Sub 'SetToolbarButtonsVisibility

		''' <summary>
		''' Returns True for the ten names below once the wrapper has run. This holds even if the
		''' wrapper stopped at one of its checks or reported an exception. Any other name leaves the
		''' default False. A SyvoRixException from a wrapper passes out of here.
		''' </summary>
		Public Function HandleCommand(ByVal CmdName As String) As Boolean

			' Each Case calls its wrapper before setting the result. A SyvoRixException rethrown
			' by a wrapper therefore leaves the function before True is assigned.
			Select Case CmdName

				Case "ImplementInterface"
					ImplementInterface()
					HandleCommand = True
				Case "ImplementObjectConstructionAndDestruction"
					ImplementObjConstrDestr()
					HandleCommand = True
				Case "ImplementCommonObjectOperations"
					ImplementCommonObjOps()
					HandleCommand = True
				Case "ImplementMemberOverride"
					ImplementMemberOverride()
					HandleCommand = True
				Case "ImplementObjectSerializationAndDeserialization"
					ImplementObjSerDeser()
					HandleCommand = True
				Case "ImplementCSharpEventDefinitionCode"
					ImplementCsEventDefCode()
					HandleCommand = True

				Case "InsertCustomAttributeClass"
					InsertCustomAttributeClass()
					HandleCommand = True
				Case "InsertCustomExceptionClass"
					InsertCustomExceptionClass()
					HandleCommand = True
				Case "InsertCustomFormatterClass"
					InsertCustomFormatterClass()
					HandleCommand = True
				Case "InsertStronglyTypedCollectionClass"
					InsertCollClass()
					HandleCommand = True

				' Unknown names fall through here, including an empty string and InsertNewClass,
				' and the function returns its default False.
				Case Else
					' do nothing ... 

			End Select

		End Function 'HandleCommand

		'ImplementInterface
		'------------------------------------------------------4.28.07-
		Private Sub ImplementInterface()

			' Sequence shared by the wizard wrappers: gate on LastApiError, count the call, check
			' host state, then run the engine. A failed host check ends the run quietly or with a
			' message, never by throwing.
			Try

				' When LastApiError is 0, the CSuppGlobal warning is shown and the run ends before
				' the counter moves, so such calls never raise m_ticks_ImplIface.
				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				' The call is counted before the project and document checks, so a call that later
				' stops for lack of a text document still moves the tick value toward its cap of
				' 30.
				m_async_cnt_ImplIface += 1
				' Single-line nested If, so the tick rises only when both tests pass. Example: on
				' the fourth counted call the counter is 4 and the tick goes from 10 to 20.
				If m_async_cnt_ImplIface > 2 Then If m_ticks_ImplIface < 30 Then m_ticks_ImplIface += 10

				' This wrapper shows no message of its own when no project is open; the run just
				' ends.
				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				' Any active window other than a text document, such as a designer, gets the
				' standard no-document message and ends the run.
				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' This wizard accepts only documents of ELanguageType.eltVBasic.
				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' A new engine is built for each run and takes the current tick value at Init.
				' Init must come before the wizard call, and Shutdown follows it.
				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_ImplIface)
					.ImplementInterface()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				' A bare Throw rethrows the SyvoRixException with its stack intact, so it reaches
				' the caller of HandleCommand.
				Throw

			Catch ex As Exception

				' Any other exception is reported under this fully qualified procedure name and
				' then swallowed, so HandleCommand still returns True.
				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementInterface", ex)

			End Try

		End Sub 'ImplementInterface

		'ImplementCommonObjectOps
		'------------------------------------------------------4.28.07-
		Private Sub ImplementCommonObjOps()

			' Same sequence as ImplementInterface, with its own counter and m_ticks_ImplComObjOps,
			' ending in the engine's ImplementCommonObjectOps.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_ImplComObjOps += 1
				' Each wizard counts separately. After three ImplementInterface runs this tick is
				' still 0, and it only moves once this wizard has run three times itself.
				If m_async_cnt_ImplComObjOps > 2 Then If m_ticks_ImplComObjOps < 30 Then m_ticks_ImplComObjOps += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' A C# document is turned away here with the same message as a window that is not
				' a text document.
				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_ImplComObjOps)
					.ImplementCommonObjectOps()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementCommonObjOps", ex)

			End Try

		End Sub 'ImplementCommonObjOps

		'InsertCustomAttributeClass
		'------------------------------------------------------4.28.07-
		Private Sub InsertCustomAttributeClass()

			' Runs the engine's InsertCustomAttributeClass after the same gates as the implement
			' wrappers, using m_async_cnt_InsClsCustAttr and m_ticks_InsClsCustAttr.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_InsClsCustAttr += 1
				' The cap is tested before adding, so the value stays on 0, 10, 20 or 30 and never
				' passes 30.
				If m_async_cnt_InsClsCustAttr > 2 Then If m_ticks_InsClsCustAttr < 30 Then m_ticks_InsClsCustAttr += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_InsClsCustAttr)
					' The wizard call runs inside the With block, and Shutdown is reached once it
					' returns.
					.InsertCustomAttributeClass()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomAttributeClass", ex)

			End Try

		End Sub 'InsertCustomAttributeClass

		'InsertCustomFormatterClass
		'------------------------------------------------------4.28.07-
		Private Sub InsertCustomFormatterClass()

			' Counter and tick field names differ here: m_async_cnt_InsClsCustFormatter controls
			' m_ticks_InsClsCustForm, which is the value passed to Init.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_InsClsCustFormatter += 1
				' Example: after five counted calls this tick is 30. A sixth call leaves it at 30
				' because the inner test fails.
				If m_async_cnt_InsClsCustFormatter > 2 Then If m_ticks_InsClsCustForm < 30 Then m_ticks_InsClsCustForm += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_InsClsCustForm)
					.InsertCustomFormatterClass()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
									"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomFormatterClass", ex)

			End Try

		End Sub 'InsertCustomFormatterClass

		'ImplementObjSerDeser
		'------------------------------------------------------4.28.07-
		Private Sub ImplementObjSerDeser()

			' Reached from the ImplementObjectSerializationAndDeserialization command. It calls
			' the engine's ImplementObjectSerialization with m_ticks_ImplObjSerDeser.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_ImplObjSerDeser += 1
				If m_async_cnt_ImplObjSerDeser > 2 Then If m_ticks_ImplObjSerDeser < 30 Then m_ticks_ImplObjSerDeser += 10

				' An open project is required before the editor window is examined, so with no
				' project open the window and language checks are never reached.
				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_ImplObjSerDeser)
					.ImplementObjectSerialization()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementObjSerDeser", ex)

			End Try

		End Sub 'ImplementObjSerDeser

		'ImplementObjConstrDestr
		'------------------------------------------------------4.28.07-
		Private Sub ImplementObjConstrDestr()

			' Reached from ImplementObjectConstructionAndDestruction. Its counter is
			' m_async_cnt_ImplObjConstrDestr but its tick field is m_ticks_ImplObjJobs, and the
			' engine method it calls is ImplementObjectConstruction.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_ImplObjConstrDestr += 1
				If m_async_cnt_ImplObjConstrDestr > 2 Then If m_ticks_ImplObjJobs < 30 Then m_ticks_ImplObjJobs += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' m_ticks_ImplObjJobs is read here after any increment above, so the third counted
				' call already passes 10 to Init.
				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_ImplObjJobs)
					.ImplementObjectConstruction()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementObjConstrDestr", ex)

			End Try

		End Sub 'ImplementObjConstrDestr

		'InsertCollClass
		'------------------------------------------------------4.28.07-
		Private Sub InsertCollClass()

			' Handles InsertStronglyTypedCollectionClass by calling the engine's
			' InsertCollectionClass with m_ticks_InsClsColl after the usual gates.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_InsClsColl += 1
				If m_async_cnt_InsClsColl > 2 Then If m_ticks_InsClsColl < 30 Then m_ticks_InsClsColl += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_InsClsColl)
					.InsertCollectionClass()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				' Only SyvoRixException escapes. The Catch order matters, because the general
				' Exception clause would otherwise catch it first.
				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCollClass", ex)

			End Try

		End Sub 'InsertCollClass

		'InsertCustomExceptionClass
		'------------------------------------------------------4.28.07-
		Private Sub InsertCustomExceptionClass()

			' Same gates and engine lifetime as the other wrappers, using
			' m_async_cnt_InsClsCustExcp and m_ticks_InsClsCustExcp.
			Try

				' The warning object exists only inside the With block and is dropped after
				' ShowWarning; nothing of it is kept.
				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_InsClsCustExcp += 1
				If m_async_cnt_InsClsCustExcp > 2 Then If m_ticks_InsClsCustExcp < 30 Then m_ticks_InsClsCustExcp += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_InsClsCustExcp)
					.InsertCustomExceptionClass()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertCustomExceptionClass", ex)

			End Try

		End Sub 'InsertCustomExceptionClass

		'ImplCsEventDefCode
		'------------------------------------------------------4.28.07-
		Private Sub ImplementCsEventDefCode()

			' Differs from the other wizard wrappers only in its language gate and in passing True
			' to StdNoDocActiveMessage for both window failures.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_ImplCsEventDefCode += 1
				If m_async_cnt_ImplCsEventDefCode > 2 Then If m_ticks_ImplCsEventDefCode < 30 Then m_ticks_ImplCsEventDefCode += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					' True is passed here and at the language check below. The Visual Basic
					' wizards call the message without an argument.
					StdNoDocActiveMessage(True)
					Exit Sub
				End If

				' The only wizard here that requires ELanguageType.eltCSharp instead of VBS. A VB
				' document is rejected with the same message as a non-source window.
				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltCSharp) Then
					StdNoDocActiveMessage(True)
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_ImplCsEventDefCode)
					' Runs the engine's ImplementCSharpEventDefinition with
					' m_ticks_ImplCsEventDefCode.
					.ImplementCSharpEventDefinition()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementCsEventDefCode", ex)

			End Try

		End Sub 'ImplementCsEventDefCode

		'ImplementMemberOverride
		'------------------------------------------------------4.28.07-
		Private Sub ImplementMemberOverride()

			' Follows the same steps as ImplementInterface, using m_async_cnt_ImplMemberOverride
			' and m_ticks_ImplMemberOverride.
			Try

				If g_oAppSettings_HKLM.LastApiError = 0 Then
					With New CyvaTor.CSuppGlobal
						.ShowWarning()
					End With
					Exit Sub
				End If

				m_async_cnt_ImplMemberOverride += 1
				If m_async_cnt_ImplMemberOverride > 2 Then If m_ticks_ImplMemberOverride < 30 Then m_ticks_ImplMemberOverride += 10

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' Like the other Visual Basic wizards, a C# document gets the no-document message
				' rather than a language-specific one.
				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				With New AdvCodeBuildersEngine
					.Init(g_dteMain, g_addinMain, _
							g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_WindowHandler, _
							m_ticks_ImplMemberOverride)
					.ImplementMemberOverride()
					.Shutdown()
				End With


			Catch ex As SyvoRixException

				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.ImplementMemberOverride", ex)

			End Try

		End Sub 'ImplementMemberOverride

		'InsertClass
		'------------------------------------------------------4.28.07-
		Private Sub InsertSimpleClass_Toolbar()

			' Unlike the other wrappers, this one skips the LastApiError gate and the counters. It
			' uses CodeBuilders.CodeBuilders, built through its constructor without a window
			' handler or tick value, instead of AdvCodeBuildersEngine, and it makes no Init or
			' Shutdown call.
			Try

				If Not IsProjectOpen(g_dteMain) Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If Not IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				' The builder is constructed with its dependencies and InsertClass is called
				' straight away. The object is dropped when the With block ends.
				With New CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, _
						g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
					.InsertClass()
				End With


			Catch ex As SyvoRixException

				' Error handling matches the other wrappers: a SyvoRixException goes to the
				' caller, and anything else is reported under this procedure's name below.
				Throw

			Catch ex As Exception

				ExceptionMessage("Exception caught by the generic procedure handler in: " & _
										"SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrAdvCodeBuilders.InsertSimpleClass_Toolbar", ex)

			End Try

		End Sub 'InsertSimpleClass_Toolbar


	End Class 'CbrAdvCodeBuilders

End Namespace '*** SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars
