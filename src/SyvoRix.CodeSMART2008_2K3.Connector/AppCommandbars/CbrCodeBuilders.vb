' Registers four code-builder commands with the IDE: insert a class, add a property, add a method
' and switch assignment values. It places their buttons in the add-in menu, the toolbar and the
' code window context menus, always through CmbUtils with the shared g_dteMain and g_addinMain
' objects. One command name string links each registration, each button and the matching branch of
' HandleCommand, so a name must stay identical in all of these places. Each handler hides the
' text-suggestion popup, checks that a project is open and that a Visual Basic text document is
' active, then builds a new CodeBuilders object from the global settings, database server and
' workspace and calls one of its methods. AddProperty, AddMethod and InsertClass each keep a
' static flag, so a call that arrives while the same wizard is still running does nothing.
Option Strict On
Option Explicit On

Imports Microsoft.Office.Core
Imports EnvDTE

Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SolvaRen

Imports DAO360

Namespace AppCommandbars
    ''' -----------------------------------------------------------------------------
    ''' Project	 : CodeSMARTConnector2k5Onward
    ''' Class	 : AppCommandbars.CbrCodeBuilders
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This class handles the commandbars for Code Builders
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Class CbrCodeBuilders

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Add Simple Code Builders popup menu in CodeSMART2008/2K3 Edition menu
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            ' Holds the popup returned by AddPopupMenu; the four buttons below are added to this
            ' popup instead of to ParentCommandbar.
            Dim oPopupMenu As CommandBar

            '0- popup menu
            oPopupMenu = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Simple Code &Builders", "AXCS132")
            ' Insert New Class passes only the image and leaves the style, shortcut and later
            ' arguments at their defaults; the property and method entries below set them
            ' explicitly.
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, "InsertNewClass", "Insert New &Class...", "Opens the 'Insert New Class' wizard", EResImage.eciInsertClass)
            ' The shortcut text is looked up in g_oKeybShortcuts with the same
            ' CommandsWithShortcuts member used in UISetup_AddCommands and UISetup_AddToToolbar,
            ' so the caption reflects whatever binding that object currently holds.
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, "AddNewProperty", "Add New &Property...", "Opens the 'Add New Property' wizard", EResImage.eciNewProp, , True, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, "AddNewMethod", "Add New &Method...", "Opens the 'Add New Method' wizard", EResImage.eciNewMeth, , False, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, "SwitchAssignmentValues", "&Switch Assignment Values", "Switches values around the '=' character", EResImage.eciSwitchAssignmentValues, , True)

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Add commands of Code Builders
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub UISetup_AddCommands()

            ' Each name registered here is the exact string HandleCommand matches, and the buttons
            ' in this class refer to the same names, so renaming a command means changing every
            ' occurrence together.
            Call CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertNewClass", "Insert New &Class...", "Opens the 'Insert New Class' wizard", EResImage.eciInsertClass)

            ' Only the property and method commands are registered with a shortcut string; Insert
            ' New Class and Switch Assignment Values get none.
            Call CmbUtils.AddCommand(g_dteMain, g_addinMain, "AddNewProperty", "Add New &Property...", "Opens the 'Add New Property' wizard", EResImage.eciNewProp, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            Call CmbUtils.AddCommand(g_dteMain, g_addinMain, "AddNewMethod", "Add New &Method...", "Opens the 'Add New Method' wizard", EResImage.eciNewMeth, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))
            Call CmbUtils.AddCommand(g_dteMain, g_addinMain, "SwitchAssignmentValues", "&Switch Assignment Values", "Switches values around the '=' character", EResImage.eciSwitchAssignmentValues)

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Add buttons related to Code Builders
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            ' The toolbar gets icon-only buttons for just the property and method commands; "B_1"
            ' and "B_2" go in the argument position that the menu buttons leave empty.
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AddNewProperty", "Add New &Property...", "Opens the 'Add New Property' wizard", EResImage.eciNewProp, "B_1", True, MsoButtonStyle.msoButtonIcon, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AddNewMethod", "Add New &Method...", "Opens the 'Add New Method' wizard", EResImage.eciNewMeth, "B_2", False, MsoButtonStyle.msoButtonIcon, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))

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
        ''' Add items in the quick menu of Active Code window
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)

            ' Both the code window menu and the popup menu receive the same button; either
            ' argument may be Nothing, and the private overload skips it.
            Call UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)

            Call UISetup_AddToCodeWindowMenu(PopupCommandbar)

        End Sub

        ''' <summary>
        ''' Adds only the Switch Assignment Values button, with the tag "CodeSMART_D_1"; a Nothing
        ''' commandbar returns before CmbUtils is called.
        ''' </summary>
        Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)
            If ParentCommandbar Is Nothing Then Exit Sub

            'Insert New Class should not be included into this menu
            Call CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "SwitchAssignmentValues", "&Switch Assignment Values", "Switches values around the '=' character", EResImage.eciSwitchAssignmentValues, "CodeSMART_D_1", True)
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
        ''' <param name="CmdName">The command name</param>
        ''' -----------------------------------------------------------------------------
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            ' Starts as True, so every matched case keeps it; only Case Else clears it.
            Dim bHandled As Boolean = True

            ' False means the name is not one of this class's four commands. True only means the
            ' name was recognized. Failures other than SyvoRixException are reported inside the
            ' handler and do not change the result.
            Select Case CmdName
                ' Example: "AddNewMethod" runs AddMethod and the function returns True, while
                ' "ShowCodeFlowWindow" matches no case and returns False.
                Case "InsertNewClass"
                    Call InsertClass()
                Case "AddNewProperty"
                    Call AddProperty()
                Case "AddNewMethod"
                    Call AddMethod()
                Case "SwitchAssignmentValues"
                    Call cbeSwitchAssignmentValues_Click()
                Case Else
                    bHandled = False
            End Select

            Return bHandled

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Add a property
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Sub AddProperty()
            ' Static local, so its value persists across calls to AddProperty and acts as a
            ' re-entry guard for this method only; AddMethod and InsertClass have separate flags.
            Static s_bAlreadyShowingDialog As Boolean

            ' Hiding the suggestion popup is best effort: any exception is swallowed so it cannot
            ' block the command, and the popup is hidden even when the guard below then exits.
            Try
                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If
            Catch
            End Try

            ' If the property wizard is already running, for example because the command fired
            ' again while the dialog is open, the second call returns at once.
            If s_bAlreadyShowingDialog = True Then
                Exit Sub
            End If
            Try

                ' The flag is set inside the Try, so the Finally clears it on every exit path,
                ' including the early Exit Sub checks and any exception.
                s_bAlreadyShowingDialog = True

                ' With no project open the method returns silently, without the message shown by
                ' the two checks below.
                If IsProjectOpen(g_dteMain) = False Then
                    Exit Sub
                End If

                ' A designer or any other non-text window is active, so the standard no-document
                ' message is shown and the command stops.
                If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                ' Only Visual Basic documents are accepted; a text document in any other language
                ' gets the same message.
                If IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    StdNoDocActiveMessage()
                    Exit Sub
                End If

                ' A new CodeBuilders is built for each command from the shared globals, so no
                ' builder state carries over between invocations; the reference is dropped right
                ' after the call.
                Dim oCbs As CodeSMART2008_2K3.CodeBuilders.CodeBuilders = New CodeSMART2008_2K3.CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                Call oCbs.AddProperty()
                oCbs = Nothing

            Catch Ex As SyvoRixException
                ' SyvoRixException is passed up to the caller. Any other exception is shown to
                ' the user and the command ends normally.
                Throw

            Catch Ex As Exception
                ' The message names this method so the report shows where the failure came from;
                ' the exception is not rethrown.
                Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCodeBuilders.AddProperty", Ex)
            Finally
                ' Clearing the flag here lets the next AddProperty call run after a success, an
                ' early exit or a reported exception.
                s_bAlreadyShowingDialog = False
            End Try

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Add a method
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Sub AddMethod()
            ' Same re-entry guard as AddProperty, with a flag used only by AddMethod.
            Static s_bAlreadyShowingDialog As Boolean

            Try
                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If
            Catch
            End Try

            If s_bAlreadyShowingDialog = True Then
                Exit Sub
            End If
            Try

                s_bAlreadyShowingDialog = True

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

                Dim oCbs As CodeSMART2008_2K3.CodeBuilders.CodeBuilders = New CodeSMART2008_2K3.CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                ' Only this call differs from AddProperty; the preconditions, error handling and
                ' flag reset are the same.
                Call oCbs.AddMethod()
                oCbs = Nothing

            Catch Ex As SyvoRixException
                ' Rethrown unchanged; any other exception is reported below and swallowed.
                Throw

            Catch Ex As Exception
                Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCodeBuilders.AddMethod", Ex)
            Finally
                s_bAlreadyShowingDialog = False
            End Try

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Switches assignment values
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Sub cbeSwitchAssignmentValues_Click()
            Try
                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If
            Catch
            End Try

            ' Unlike the three wizard handlers, this one keeps no re-entry flag and so needs no
            ' Finally block to reset one.
            Try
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

                Dim oCbs As CodeSMART2008_2K3.CodeBuilders.CodeBuilders = New CodeSMART2008_2K3.CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                ' Works on the active Visual Basic text document validated by the checks above.
                Call oCbs.SwitchAssignmentValues()
                oCbs = Nothing

            Catch ex As SyvoRixException
                Throw

            Catch ExSuggest As Exception
                Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector." &
                    "AppCommandbars.CbrCodeBuilders.cbeSwitchAssignmentValues_Click (System.Object, System.Boolean, System.Boolean)", ExSuggest)
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Insert a class
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Sub InsertClass()
            ' Same re-entry guard pattern as AddProperty and AddMethod, with its own flag.
            Static s_bAlreadyShowingDialog As Boolean

            Try
                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If
            Catch
            End Try

            If s_bAlreadyShowingDialog = True Then
                Exit Sub
            End If
            Try

                s_bAlreadyShowingDialog = True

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

                Dim oCbs As CodeSMART2008_2K3.CodeBuilders.CodeBuilders = New CodeSMART2008_2K3.CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                ' Reached only after the same project, window-type and language checks as the
                ' other builders.
                Call oCbs.InsertClass()
                oCbs = Nothing

            Catch Ex As SyvoRixException
                Throw

            Catch Ex As Exception
                Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCodeBuilders.InsertClass", Ex)
            Finally
                s_bAlreadyShowingDialog = False
            End Try

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' New long or SQLString
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Sub cbeNewLongOrSQLString_m_Click()
            Try
                If g_oTextSuggest.Visible = True Then
                    g_oTextSuggest.Hide()
                End If
            Catch
            End Try

            Try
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

                Dim oCbs As CodeSMART2008_2K3.CodeBuilders.CodeBuilders = New CodeSMART2008_2K3.CodeBuilders.CodeBuilders(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                Call oCbs.NewLongOrSQLString()
                oCbs = Nothing

            Catch Ex As SyvoRixException
                Throw

            Catch Ex As Exception
                Call ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrCodeBuilders.cbeNewLongOrSQLString_m_Click (System.Object, System.Boolean, System.Boolean)", Ex)
            End Try
        End Sub
    End Class        'CbrCodeBuilders

End Namespace
