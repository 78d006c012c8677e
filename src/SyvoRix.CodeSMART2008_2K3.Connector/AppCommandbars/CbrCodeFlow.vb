' Registers two Code Flow Explorer commands, one that shows its window and one that parses the
' current method in it, and adds their buttons to the add-in menu, the toolbar and the code window
' context menus through CmbUtils. HandleCommand maps the same command name strings to the two
' click handlers, so the names must match everywhere they appear. Both handlers hide the
' text-suggestion popup first and then work through the shared g_oCodeFlow object. Parsing also
' needs an open project and an active Visual Basic text document, and it creates the explorer
' window before parsing if the window does not yet exist.
Option Strict On
Option Explicit On

Imports Microsoft.Office.Core
Imports EnvDTE

Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SolvaRen

Namespace AppCommandbars
	
	''' -----------------------------------------------------------------------------
	''' Project	 : CodeSMARTConnector2k5Onward
	''' Class	 : AppCommandbars.CbrCodeFlow
	''' 
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' This class handles the commandbars of Code Flow Explorer
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Class CbrCodeFlow
	
	#Region "Code Flow Explorer"
	
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Add Code Flow Explorer menu in the CodeSMART2008/2K3 Edition menu
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

			' Added directly to the parent menu rather than to a popup; "AXCS060" goes in the
			' argument position where the toolbar call passes "A_12".
			Call CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ShowCodeFlowWindow", "Co&de Flow Explorer", "Opens the 'Code Flow Explorer' window", EResImage.eciCodeFlow, "AXCS060")
			
		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Add commands of Code Flow Explorer
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Sub UISetup_AddCommands()

			Call CmbUtils.AddCommand(g_dteMain, g_addinMain, "ShowCodeFlowWindow", "Co&de Flow Explorer", "Opens the 'Code Flow Explorer' window", EResImage.eciCodeFlow)

			' Registered without an image, and it gets no main menu or toolbar button, only the
			' context-menu entries added below.
			Call CmbUtils.AddCommand(g_dteMain, g_addinMain, "ParseMethodInCodeFlowExplorer", "&Parse Method in Code Flow Explorer", "Parses the current method in the Code Flow Explorer window")
		
		End Sub
		
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Add items in the quick menu of Active Code window
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)
			
			' Both the code window menu and the popup menu receive the same button; either
			' argument may be Nothing, and the private overload skips it.
			Call UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)

			Call UISetup_AddToCodeWindowMenu(PopupCommandbar)

		End Sub
		
		Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)
			If ParentCommandbar Is Nothing Then Exit Sub
			
			' Uses eciNone to match the image-less command registration, with the tag
			' "CodeSMART_D_11".
			Call CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ParseMethodInCodeFlowExplorer", "&Parse Method in Code Flow Explorer",  "Parses the current method in the Code Flow Explorer window", EResImage.eciNone, "CodeSMART_D_11", True)
		End Sub
		
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Set visibility of CodeSMART2008/2K3 Edition Toolbar buttons
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Sub SetToolbarButtonsVisibility()
			Dim oSt As CAppSettings
			
			oSt = g_oAppSettings_HKCU
			oSt = Nothing
		End Sub
		
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Add buttons of Code Flow Explorer
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

			' Icon-only button; its caption uses the access key &F, while the menu entry uses &d.
			Call CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ShowCodeFlowWindow", "Code &Flow Explorer",  "Opens the 'Code Flow Explorer' window", EResImage.eciCodeFlow, "A_12", False, MsoButtonStyle.msoButtonIcon)
			
		End Sub
		
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Set visibility of CodeSMART2008/2K3 Edition Toolbar Edit Window buttons
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Sub SetEditCommandButtonsVisibility()
			Dim oSt As CAppSettings
			
			oSt = g_oAppSettings_HKCU
			oSt = Nothing

		End Sub

		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Handle commands defined in this class
		''' </summary>
		''' -----------------------------------------------------------------------------
		Public Function HandleCommand(ByVal CmdName As String) As Boolean
			' Starts as True and is cleared only for names other than the two handled here; for
			' example "AddNewProperty" returns False.
			Dim bHandled As Boolean = True
			
			Select Case CmdName
				Case "ShowCodeFlowWindow"
					Call ShowWindow_Click()
				Case "ParseMethodInCodeFlowExplorer"
					Call ParseMethod_Click()
				Case Else
					bHandled = False
			End Select
			
			Return bHandled
			
		End Function
		
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Parse the current method in the Code Flow Explorer
		''' </summary>
		''' -----------------------------------------------------------------------------
		Private Sub ParseMethod_Click()
			
			Try
				If g_oTextSuggest.Visible = True Then
					g_oTextSuggest.Hide()
				End If
			Catch
			End Try
			
			Try
				' With no project open the method returns silently; the two checks below show the
				' standard no-document message instead.
				If IsProjectOpen(g_dteMain) = False Then
					Exit Sub
				End If

				If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
					StdNoDocActiveMessage()
					Exit Sub
				End If

				If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
					StdNoDocActiveMessage()
					Exit Sub
				End If
				
				' Ensures the window exists before Parse is called: it is shown only when not yet
				' created, and an existing window is left as it is.
				If g_oCodeFlow.IsCreated() = False Then
					Call g_oCodeFlow.ShowWindow()
				End If
				
				Call g_oCodeFlow.Parse()
			Catch Ex As SyvoRixException
				' SyvoRixException is passed up to the caller. Any other exception is shown to
				' the user and the command ends normally.
				Throw
			
			Catch Ex As Exception
				' Reports and swallows any exception other than SyvoRixException, so the command
				' ends normally.
				Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.CbrCodeFlow.cbeParseMethod_Click", Ex)
			End Try

		End Sub
		
		''' -----------------------------------------------------------------------------
		''' <summary>
		''' Show Code Flow Explorer
		''' </summary>
		''' -----------------------------------------------------------------------------
		Private Sub ShowWindow_Click()
			
			Try
				If g_oTextSuggest.Visible = True Then
					g_oTextSuggest.Hide()
				End If
			Catch
			End Try
			
			Try
				' Showing the window needs no project, window-type or language check, unlike
				' parsing.
				Call g_oCodeFlow.ShowWindow()
			Catch Ex As SyvoRixException
				' Rethrown unchanged, as in ParseMethod_Click; other exceptions are reported
				' below.
				Throw
			
			Catch Ex As Exception
				Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.CbrCodeFlow.cbeShowWindow_Click", Ex)
			End Try
			
		End Sub

	#End Region
		
	End Class		'CbrCodeFlow
		
End Namespace
