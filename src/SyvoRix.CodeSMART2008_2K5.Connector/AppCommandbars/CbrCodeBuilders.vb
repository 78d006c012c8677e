' Registers four code-builder commands with the IDE through CmbUtils and sends their execution to
' the CodeBuilders engine. UISetup_AddCommands creates the named commands, and the menu, toolbar
' and code-window setup methods place buttons that point at those same names. HandleCommand maps
' an invoked name back to a private handler. Each handler first checks that a project is open,
' that the active window is a text document, and that the document's language is Visual Basic. It
' then builds a fresh CodeBuilders from the shared GlobalTypes objects and calls one operation on
' it. Three of the handlers also hold a Boolean that blocks reentry while their wizard runs.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals

Namespace AppCommandbars
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    Friend Class CbrCodeBuilders

        ''' <summary>
        ''' Reentrancy flags, one per wizard. AddProperty, AddMethod and InsertClass each set theirs
        ''' on entry and clear it in their Finally block. These are instance fields, so they only
        ''' guard calls made through the same CbrCodeBuilders object.
        ''' </summary>
        Private m_bAddNewPropertyRunning As Boolean
        Private m_bAddNewMethodRunning As Boolean
        Private m_bInsertNewClassRunning As Boolean

        '*************************************************************************
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            Dim oCmdBar As CommandBar
            ' Creates a submenu under ParentCommandbar; all four buttons below go into this
            ' submenu, not into the parent itself.
            oCmdBar = CmbUtils.AddPopupMenu(GlobalTypes.g_dteMain, ParentCommandbar, "Simple Code &Builders", "AXCS132")

            ' Each button's command name, for example "InsertNewClass", must match a name
            ' registered in UISetup_AddCommands and a Case in HandleCommand; otherwise
            ' HandleCommand returns False for it.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, oCmdBar, "InsertNewClass", _
                            "Insert New &Class...", "Opens the 'Insert New Class' wizard", EResImage.eciInsertClass)
            ' The shortcut text is read from g_oKeybShortcuts when this setup runs, so a shortcut
            ' changed later is not reflected until the buttons are rebuilt. Only the property and
            ' method entries are given shortcut text.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, oCmdBar, "AddNewProperty", _
                            "Add New &Property...", "Opens the 'Add New Property' wizard", EResImage.eciNewProp, , True, , _
                            GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, oCmdBar, "AddNewMethod", _
                            "Add New &Method...", "Opens the 'Add New Method' wizard", EResImage.eciNewMeth, , , , _
                            GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, oCmdBar, "SwitchAssignmentValues", _
                            "&Switch Assignment Values", "Switches values around the '=' character", EResImage.eciSwitchAssignmentValues, , True)

        End Sub

        '*************************************************************************
        Public Sub UISetup_AddCommands()

            ' Creates the named commands that the menu, toolbar and code-window buttons refer to.
            ' The property and method commands get their shortcut strings here as well, from the
            ' same g_oKeybShortcuts lookup the menu buttons use.
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, "InsertNewClass", "Insert New &Class...", _
                            "Opens the 'Insert New Class' wizard", EResImage.eciInsertClass)
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, "AddNewProperty", "Add New &Property...", _
                            "Opens the 'Add New Property' wizard", EResImage.eciNewProp, _
                            GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, "AddNewMethod", "Add New &Method...", _
                            "Opens the 'Add New Method' wizard", EResImage.eciNewMeth, _
                            GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, "SwitchAssignmentValues", "&Switch Assignment Values", _
                            "Switches values around the '=' character", EResImage.eciSwitchAssignmentValues)

        End Sub

        '*************************************************************************
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            ' Only the property and method builders get toolbar buttons, and msoButtonIcon shows
            ' them as icons only. The command names and shortcut lookups are the same as in the
            ' menu, so both entries run the same handler.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, "AddNewProperty", "Add New &Property...", _
                                              "Opens the 'Add New Property' wizard", EResImage.eciNewProp, "B_1", True, MsoButtonStyle.msoButtonIcon, _
                                              GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, "AddNewMethod", "Add New &Method...", _
                                              "Opens the 'Add New Method' wizard", EResImage.eciNewMeth, "B_2", , MsoButtonStyle.msoButtonIcon, _
                                              GlobalTypes.g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))

        End Sub

        '*************************************************************************
        Public Sub SetToolbarButtonsVisibility()

            Dim cSettings As CyvaTor.CAppSettings = GlobalTypes.g_oAppSettings_HKCU
            cSettings = Nothing

        End Sub

        '*************************************************************************
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)

            ' Adds the same Switch Assignment Values button to both bars. The one-argument
            ' overload returns early when its bar is Nothing, so either bar may be absent.
            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)

        End Sub

        '*************************************************************************
        Friend Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

            ' A missing bar is skipped quietly, for example when the two-argument overload
            ' receives Nothing for one of its bars.
            If ParentCommandbar Is Nothing Then
                Exit Sub
            End If

            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, "SwitchAssignmentValues", "&Switch Assignment Values", _
                                              "Switches values around the '=' character", EResImage.eciSwitchAssignmentValues, "CodeSMART_D_1", True)

        End Sub

        '*************************************************************************
        Public Sub SetEditCommandButtonsVisibility()

            Dim cSettings As CyvaTor.CAppSettings = GlobalTypes.g_oAppSettings_HKCU
            cSettings = Nothing

        End Sub

        '***********************************************************************
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' Starts as True and is cleared only in Case Else. The result is therefore True for
            ' exactly the four command names below and False for any other string, including an
            ' empty one.
            Dim bHandled As Boolean = True

            Select Case CmdName

                Case "InsertNewClass"
                    Call InsertClass()
                Case "AddNewProperty"
                    Call AddProperty()
                Case "AddNewMethod"
                    Call AddMethod()

                Case "SwitchAssignmentValues"
                    ' The handler never reads its parameters, so Nothing and two False values are
                    ' passed only to fit its signature. Because the Boolean parameters are ByRef,
                    ' the literals are passed through temporaries.
                    cbeSwitchAssignmentValues_Click(Nothing, False, False)
                Case Else
                    bHandled = False

            End Select

            Return bHandled

        End Function

        '*************************************************************************
        '*************************************************************************

#Region "Specific Button Click Handlers"

        '*************************************************************************
        Private Sub AddProperty()

            ' Opens the property wizard on the active Visual Basic document, after the guard and
            ' checks below.
            Dim oCodeBuilders As CodeBuilders.CodeBuilders

            'to be safer on this, adding in optional reentrancy protection
            If m_bAddNewPropertyRunning = True Then
                ' A call that arrives while the wizard is still running returns here, before the
                ' Try. That way the Finally does not clear a flag that the running call still
                ' owns.
                Exit Sub
            Else
                m_bAddNewPropertyRunning = True
            End If
            Try


                ' An Exit Sub inside the Try still runs the Finally, so every early exit below
                ' also resets the reentrancy flag.
                If Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) = False Then Exit Sub

                ' The active editor must be a text document, and then its language must be Visual
                ' Basic. Either failure shows the same no-document message and stops before any
                ' CodeBuilders is created.
                If GlobalTypes.g_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, ELanguageType.eltVBasic) = False Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                ' A new CodeBuilders is constructed on each call from the shared GlobalTypes
                ' objects, so no builder instance is reused between invocations.
                oCodeBuilders = New CodeBuilders.CodeBuilders(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM, _
                                                                GlobalTypes.g_oDbServer, GlobalTypes.g_oWorkspace)
                oCodeBuilders.AddProperty()
                oCodeBuilders = Nothing

            Catch oAExc As Utility.SyvoRixException
                ' SyvoRixException goes to the caller unchanged. This Catch must stay before the
                ' generic one, which would otherwise take it, since every catchable type derives
                ' from Exception.
                Throw
            Catch oExc As Exception
                ' Any other exception is shown to the user through Utils.ExceptionMessage and is
                ' not rethrown. HandleCommand therefore still reports the command as handled.
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCodeBuilders.AddProperty", oExc)
            Finally
                ' Runs on every path out of the Try: normal completion, each early Exit Sub, and
                ' the rethrown SyvoRixException.
                m_bAddNewPropertyRunning = False
            End Try

        End Sub

        '*************************************************************************
        Private Sub AddMethod()

            ' Follows the same sequence as AddProperty, guarded by m_bAddNewMethodRunning and
            ' ending in CodeBuilders.AddMethod.
            Dim oCodeBuilders As CodeBuilders.CodeBuilders

            'to be safer on this, adding in optional reentrancy protection
            If m_bAddNewMethodRunning = True Then
                Exit Sub
            Else
                m_bAddNewMethodRunning = True
            End If
            Try


                If Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) = False Then Exit Sub

                If GlobalTypes.g_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, ELanguageType.eltVBasic) = False Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                oCodeBuilders = New CodeBuilders.CodeBuilders(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM, _
                                                                GlobalTypes.g_oDbServer, GlobalTypes.g_oWorkspace)
                oCodeBuilders.AddMethod()
                oCodeBuilders = Nothing

            Catch oAExc As Utility.SyvoRixException
                Throw
            Catch oExc As Exception
                ' Reported and swallowed like the other handlers, so HandleCommand still returns
                ' True for "AddNewMethod".
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCodeBuilders.AddMethod", oExc)
            Finally
                ' Clears the method flag on every exit path, so the wizard can be opened again
                ' after a failure.
                m_bAddNewMethodRunning = False
            End Try

        End Sub

        '*************************************************************************
        Private Sub cbeSwitchAssignmentValues_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

            ' Performs the same three checks as the wizard handlers. It has no reentrancy flag and
            ' no Finally block, so nothing here stops a second call from starting.
            Dim oCodeBuilders As CodeBuilders.CodeBuilders

            Try

                If Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) = False Then Exit Sub

                If GlobalTypes.g_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, ELanguageType.eltVBasic) = False Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                oCodeBuilders = New CodeBuilders.CodeBuilders(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM, _
                                                                GlobalTypes.g_oDbServer, GlobalTypes.g_oWorkspace)
                ' The assignment switch itself is done by CodeBuilders; this handler only
                ' validates the editor state and forwards the call.
                oCodeBuilders.SwitchAssignmentValues()
                oCodeBuilders = Nothing

            Catch oAExc As Utility.SyvoRixException
                Throw
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCodeBuilders.cbeSwitchAssignmentValues_Click (System.Object, System.Boolean, System.Boolean)", oExc)
            End Try

        End Sub

        '*************************************************************************
        Private Sub InsertClass()

            ' Although this adds a whole class, it still requires an open Visual Basic text
            ' document, checked in the same order as for the member builders.
            Dim oCodeBuilders As CodeBuilders.CodeBuilders

            'to be safer on this, adding in optional reentrancy protection
            If m_bInsertNewClassRunning = True Then
                ' Returns before the Try while an earlier InsertClass call is still running,
                ' leaving that call's flag in place.
                Exit Sub
            Else
                m_bInsertNewClassRunning = True
            End If
            Try


                If Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) = False Then Exit Sub

                If GlobalTypes.g_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, ELanguageType.eltVBasic) = False Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                oCodeBuilders = New CodeBuilders.CodeBuilders(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM, _
                                                                GlobalTypes.g_oDbServer, GlobalTypes.g_oWorkspace)
                ' The class wizard runs inside this call. m_bInsertNewClassRunning stays set until
                ' it returns or throws.
                oCodeBuilders.InsertClass()
                oCodeBuilders = Nothing

            Catch oAExc As Utility.SyvoRixException
                Throw
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCodeBuilders.InsertClass", oExc)
            Finally
                ' Clears the class flag on every exit path, including the early Exit Subs after
                ' the document checks.
                m_bInsertNewClassRunning = False
            End Try

        End Sub

        '*************************************************************************
        Private Sub cbeNewLongOrSQLString_m_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean)

            Dim oCodeBuilders As CodeBuilders.CodeBuilders

            Try

                If Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) = False Then Exit Sub

                If GlobalTypes.g_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                If Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, ELanguageType.eltVBasic) = False Then
                    Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                oCodeBuilders = New CodeBuilders.CodeBuilders(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM, _
                                                                GlobalTypes.g_oDbServer, GlobalTypes.g_oWorkspace)
                oCodeBuilders.NewLongOrSQLString()
                oCodeBuilders = Nothing

            Catch oAExc As Utility.SyvoRixException
                Throw
            Catch oExc As Exception
                Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrCodeBuilders.cbeNewLongOrSQLString_m_Click (System.Object, System.Boolean, System.Boolean)", oExc)
            End Try

        End Sub

#End Region

    End Class

End Namespace
