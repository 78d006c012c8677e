' Adds the error-handling commands to Visual Studio's command bars and routes their invocations to
' code that edits the active document or the open projects. UISetup_AddCommands registers each
' command name, UISetup_AddToMenu places buttons for most of them under one popup, and
' HandleCommand later maps the same names to private handlers, so a name must be spelled
' identically in all three places. Each handler builds an ErrorHandling, BulkProcessor or CEHClass
' object from the shared g_ globals and calls one operation on it, and all but the templates
' handler first check for an active Visual Basic document or an open project. In every handler the
' first Catch rethrows its exception type unchanged and any other exception is reported through
' Utils.ExceptionMessage. Some handlers use Static flags to ignore a call made while the same
' handler is still running, and the project-wide handlers that stop timers restart them in
' Finally.
Imports EnvDTE80
Imports EnvDTE
Imports SyvoRix.CodeSMART10
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

Namespace AppCommandbars

    ''' <summary>
    ''' The class declares no fields; the state it uses lives in the g_ globals and in Static locals
    ''' inside some handlers. Static locals in an instance method are kept per instance, so a
    ''' running flag only blocks repeat calls made on the same CbrErrorHandling object.
    ''' </summary>
    Friend Class CbrErrorHandling

#Region " Public methods "

        ''' <summary>
        ''' Creates the popup under ParentCommandbar and attaches nine buttons to it. Each button
        ''' names a command that UISetup_AddCommands registers. The two CW commands registered there
        ''' get no button here.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            Dim cbpMain As Microsoft.VisualStudio.CommandBars.CommandBar

            ' AddPopupMenu returns the new bar, and every button below is attached to it. The
            ' ampersand in the caption marks the access key.
            cbpMain = Globals.CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "'Try...Catch' Excep&tion Blocks", True)

            ' The fourth argument is the command name that HandleCommand switches on. The caption
            ' and tooltip repeat the ones given to AddCommand for the same name.
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "EncloseSelectionInDefaultTryCatch", "Enclose Selection in &Default 'Try...Catch'", "Enclose the selected code into the default 'Try..Catch' block")
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "EncloseSelectionInSpecificTryCatch", "Enclose Selection in &Specific 'Try...Catch'", "Enclose the selected code into a specific 'Try..Catch' block")
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "EncloseEachLineInDefaultTryCatch", "Enclose &Each Line in Default 'Try...Catch'", "Enclose each line in the selected code into the default 'Try..Catch' block", Globals.EResImage.eciNone, True)
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "EncloseEachLineInSpecificTryCatch", "Enclose E&ach Line in Specific 'Try...Catch'", "Enclose each line in the selected code into a specific 'Try..Catch' block")
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "InsertTryCatchMemberBlocks", "&Insert 'Try...Catch' Member Block(s)...", "Insert 'Try...Catch' Member Block(s) at a specified scope", Globals.EResImage.eciNone, True)
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "RemoveTryCatchMemberBlocks", "&Remove 'Try...Catch' Member Block(s)...", "Remove 'Try...Catch' Member Block(s) from a specified scope")
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "InsertLineNumbers", "Insert &Line Numbers...", "Insert Line Numbers at a specified scope", Globals.EResImage.eciNone, True)
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Remove Line Numbers from a specified scope")
            Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMain, "CustomizeTryCatchTemplates", "&Customize the 'Try...Catch' Templates...", "Open the 'Try..Catch' Templates Manager", Globals.EResImage.eciTryCatchManager, True)

        End Sub

        ''' <summary>
        ''' Registers eleven named commands. Only the two selection-wrapping commands get key
        ''' bindings: Ctrl+F11 for the default template and Ctrl+Shift+F11 for the specific one.
        ''' Every image argument is eciNone except the one for the templates manager.
        ''' </summary>
        Public Sub UISetup_AddCommands()

            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "EncloseSelectionInDefaultTryCatch", "Enclose Selection in &Default 'Try...Catch'", "Enclose the selected code into the default 'Try..Catch' block", Globals.EResImage.eciNone, "Ctrl+F11")
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "EncloseSelectionInSpecificTryCatch", "Enclose Selection in &Specific 'Try...Catch'", "Enclose the selected code into a specific 'Try..Catch' block", Globals.EResImage.eciNone, "Ctrl+Shift+F11")
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "EncloseEachLineInDefaultTryCatch", "Enclose &Each Line in Default 'Try...Catch'", "Enclose each line in the selected code into the default 'Try..Catch' block", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "EncloseEachLineInSpecificTryCatch", "Enclose E&ach Line in Specific 'Try...Catch'", "Enclose each line in the selected code into a specific 'Try..Catch' block", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertTryCatchMemberBlocks", "&Insert 'Try...Catch' Member Block(s)...", "Insert 'Try...Catch' Member Block(s) at a specified scope", Globals.EResImage.eciNone)
            ' The CW variants are described as acting on the current method, class, namespace or
            ' whole document. HandleCommand sends them to InsertTryCatchBlocks_CW and
            ' RemoveTryCatchBulk_CW.
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertTryCatchMemberBlocksCW", "&Insert 'Try...Catch' Member Block(s)", "Insert 'Try...Catch' member block(s) in the current method/class/namespace or full document", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "RemoveTryCatchMemberBlocks", "&Remove 'Try...Catch' Member Block(s)...", "Remove 'Try...Catch' Member Block(s) from a specified scope", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "RemoveTryCatchMemberBlocksCW", "&Remove 'Try...Catch' Member Block(s)", "Remove 'Try...Catch' Member Block(s) from the current method/class/namespace or full document", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertLineNumbers", "Insert &Line Numbers...", "Insert Line Numbers at a specified scope", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Remove Line Numbers from a specified scope", Globals.EResImage.eciNone)
            Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CustomizeTryCatchTemplates", "&Customize the 'Try...Catch' Templates...", "Open the 'Try..Catch' Templates Manager", Globals.EResImage.eciTryCatchManager)

        End Sub

        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
        End Sub

        ''' <summary>
        ''' The one-argument calls bind to the private overload below. The same setup therefore runs
        ''' once on the code window's context bar and once on the popup bar.
        ''' </summary>
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar, ByVal PopupCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)

            '--- Include the commands in the CodeWindow context menu
            Call Me.UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            Call Me.UISetup_AddToCodeWindowMenu(PopupCommandbar)

        End Sub

        Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
        End Sub

        ''' <summary>
        ''' Returns True for every known command name, even when that command exits early or reports
        ''' an exception through Utils.ExceptionMessage, and False for an unknown name. A
        ''' SyvoRixException raised by any command is rethrown and leaves this function.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' The loader state is checked before the command name. When LastApiError on the HKLM
            ' settings object is 0, a warning is shown and False is returned for every name, known
            ' or not, and no handler runs.
            Select Case CType(g_oAppSettings_HKLM, DraraRen._CAppSettings).LastApiError

                'Avoid trying to use this feature if the loader prevents it!
                Case 0

                    Dim oSupp As New DraraRen.CSuppGlobalClass
                    Dim sParam As String

                    sParam = ""
                    oSupp.ShowWarning(sParam)

                    HandleCommand = False

                    Exit Function

            End Select

            ' The result is set to True before dispatch, so every matched Case returns True
            ' without its own assignment. Only Case Else overrides it with False.
            HandleCommand = True

            'Evaluates the commands
            Select Case CmdName

                Case "EncloseSelectionInDefaultTryCatch"

                    Call Me.EncloseSelectionInDefaultTryCatch()

                Case "EncloseSelectionInSpecificTryCatch"

                    Call Me.EncloseSelectionInSpecificTryCatch()

                Case "InsertTryCatchMemberBlocks"

                    Call Me.InsertTryCatchBulk()

                Case "InsertTryCatchMemberBlocksCW"

                    Call Me.InsertTryCatchBlocks_CW()

                Case "RemoveTryCatchMemberBlocks"

                    Call Me.RemoveTryCatchBulk()

                Case "RemoveTryCatchMemberBlocksCW"

                    Call Me.RemoveTryCatchBulk_CW()

                Case "CustomizeTryCatchTemplates"

                    Call Me.TryCatchTemplatesManager()

                Case "EncloseEachLineInDefaultTryCatch"

                    Call Me.EncloseEachLineInDefaultTryCatch_Menu()

                Case "EncloseEachLineInSpecificTryCatch"

                    Call Me.EncloseEachLineInSpecificTryCatch_Menu()

                Case "InsertLineNumbers"

                    Call Me.InsertLineNumbers()

                Case "RemoveLineNumbers"

                    Call Me.RemoveLineNumbers()

                Case Else

                    Return False

            End Select

        End Function

#End Region

#Region " Private stuff "

        ''' <summary>
        ''' Works only when the active document is Visual Basic; otherwise a message box explains
        ''' this and nothing else runs. A new CEHClass is created for each call, initialised from
        ''' the shared settings and database objects, asked for InsertLNUnattended, then shut down.
        ''' </summary>
        Private Sub InsertLineNumbers()

            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    ' This handler and RemoveLineNumbers show their own message box, where the
                    ' other document handlers call StdNoDocActiveMessage.
                    MsgBox("The requested operation can only be performed on a Visual Basic document." & _
                                Environment.NewLine & _
                                Environment.NewLine & _
                                "Please make sure that a Visual Basic document window is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

                Dim o_EH As New AxCsEHNet10.CEHClass

                ' Init receives the IDE, add-in, both settings stores and the two database handles
                ' from g_oDbServer before any work is requested from the object.
                Call o_EH.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam)

                ' The inner Try/Finally makes Shutdown run even when InsertLNUnattended throws.
                ' The exception then reaches the outer Catch blocks.
                Try
                    Call o_EH.InsertLNUnattended(Globals.ESPCCodes.spccOK)
                Finally
                    Call o_EH.Shutdown()
                End Try

            Catch ex As SyvoRixException

                ' A SyvoRixException passes to the caller unchanged. Every other exception is
                ' reported below and goes no further. The specific Catch must stay first, because
                ' a Catch for Exception placed above it would take both.
                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.InsertLineNumbers", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Same steps as InsertLineNumbers, but it asks the CEHClass for RemoveLNUnattended.
        ''' </summary>
        Private Sub RemoveLineNumbers()

            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    MsgBox("The requested operation can only be performed on a Visual Basic document." & _
                                Environment.NewLine & _
                                Environment.NewLine & _
                                "Please make sure that a Visual Basic document window is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

                Dim o_EH As New AxCsEHNet10.CEHClass

                Call o_EH.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam)

                Call o_EH.RemoveLNUnattended(Globals.ESPCCodes.spccOK)

                Call o_EH.Shutdown()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.RemoveLineNumbers", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Wraps the current selection in the default template by passing False to
        ''' EncloseSelectionInTryCatch. A fresh ErrorHandling is built from six globals, including
        ''' g_WindowHandler, which the BulkProcessor handlers do not pass.
        ''' </summary>
        Private Sub EncloseSelectionInDefaultTryCatch()

            Try

                'Check for the current active document
                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    Call Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oEH As New ErrorHandling.ErrorHandling( _
                                                    g_dteMain, _
                                                    g_addinMain, _
                                                    g_oAppSettings_HKCU, _
                                                    g_oAppSettings_HKLM, _
                                                    g_oDbServer, _
                                                    g_WindowHandler _
                                                    )

                Call oEH.EncloseSelectionInTryCatch(False)

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.EncloseSelectionInDefaultTryCatch", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Same as EncloseSelectionInDefaultTryCatch except that it passes True and guards against
        ''' re-entry. The flag stays set while DoEvents and the enclose operation run.
        ''' </summary>
        Private Sub EncloseSelectionInSpecificTryCatch()

            ' The flag keeps its value between calls and starts False. It is set inside the Try
            ' and cleared in Finally, so it is True only while a call is in progress.
            Static bEncloseSelectionInSpecificTryCatch_Running As Boolean

            ' This test sits outside the Try. A rejected second call therefore leaves through Exit
            ' Sub without running Finally, and does not clear the flag set by the call still in
            ' progress.
            If bEncloseSelectionInSpecificTryCatch_Running = True Then Exit Sub
            Try

                ' The flag must be set before DoEvents. DoEvents processes pending window
                ' messages, and if one of them invokes this command again, that nested call sees
                ' True and returns at once.
                bEncloseSelectionInSpecificTryCatch_Running = True

                'Hack: to allow timers to execute any code.
                Application.DoEvents()

                'Check for the current active document
                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    Call Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oEH As New ErrorHandling.ErrorHandling( _
                                                    g_dteMain, _
                                                    g_addinMain, _
                                                    g_oAppSettings_HKCU, _
                                                    g_oAppSettings_HKLM, _
                                                    g_oDbServer, _
                                                    g_WindowHandler _
                                                    )

                Call oEH.EncloseSelectionInTryCatch(True)

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.EncloseSelectionInSpecificTryCatch", ex)

            Finally

                ' Finally runs on every exit from the Try, including the Exit Sub taken when no
                ' Visual Basic document is active.
                bEncloseSelectionInSpecificTryCatch_Running = False

            End Try

        End Sub

        ''' <summary>
        ''' Uses the same re-entry guard and DoEvents step as the specific-selection handler. It
        ''' calls OpenTryCatchTemplatesManager whether or not any document is active.
        ''' </summary>
        Private Sub TryCatchTemplatesManager()

            Static bTryCatchTemplatesManager_Running As Boolean

            If bTryCatchTemplatesManager_Running = True Then Exit Sub
            Try

                bTryCatchTemplatesManager_Running = True

                'Hack: to allow timers to execute any code.
                Application.DoEvents()


                Dim oEH As New ErrorHandling.ErrorHandling( _
                                                    g_dteMain, _
                                                    g_addinMain, _
                                                    g_oAppSettings_HKCU, _
                                                    g_oAppSettings_HKLM, _
                                                    g_oDbServer, _
                                                    g_WindowHandler _
                                                    )

                Call oEH.OpenTryCatchTemplatesManager()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.TryCatchTemplatesManager", ex)

            Finally

                bTryCatchTemplatesManager_Running = False

            End Try

        End Sub

        ''' <summary>
        ''' Requires an open project rather than an active Visual Basic document.
        ''' Timers_StartIfNecessary runs in Finally after success, after an exception, and also
        ''' after the early Exit Sub taken when no project is open, where FullStop was never called.
        ''' </summary>
        Private Sub InsertTryCatchBulk()

            Static bInsertTryCatchBulk_Running As Boolean

            ' A second call made while Insert is still running returns here without stopping or
            ' restarting timers.
            If bInsertTryCatchBulk_Running = True Then Exit Sub
            Try

                bInsertTryCatchBulk_Running = True

                'check if any project is present in the current solution
                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                Dim oEH As New ErrorHandling.BulkProcessor( _
                                            g_dteMain, _
                                            g_addinMain, _
                                            g_oAppSettings_HKCU, _
                                            g_oAppSettings_HKLM, _
                                            g_oDbServer _
                                            )

                ' FullStop comes after the BulkProcessor is constructed. If the constructor
                ' throws, FullStop is skipped, yet Finally still calls Timers_StartIfNecessary.
                Call Timers_FullStop(False, True)
                Call oEH.Insert()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.InsertTryCatchBulk_Menu", ex)

            Finally

                bInsertTryCatchBulk_Running = False
                Call Timers_StartIfNecessary(False, True)

            End Try

        End Sub

        ''' <summary>
        ''' Unlike the project-wide handlers, it checks for an active Visual Basic document rather
        ''' than an open project. It neither stops timers nor guards against re-entry, and it calls
        ''' InsertUnattended on a BulkProcessor.
        ''' </summary>
        Private Sub InsertTryCatchBlocks_CW()

            Try

                'Check for the current active document
                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    Call Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oEHBulk As New ErrorHandling.BulkProcessor( _
                                                    g_dteMain, _
                                                    g_addinMain, _
                                                    g_oAppSettings_HKCU, _
                                                    g_oAppSettings_HKLM, _
                                                    g_oDbServer _
                                                    )

                Call oEHBulk.InsertUnattended()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.InsertTryCatchBlocks_CW", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Project-wide counterpart of InsertTryCatchBulk that calls Remove. It has the same timer
        ''' pause and restart but no Static guard, so a repeat call is not blocked.
        ''' </summary>
        Private Sub RemoveTryCatchBulk()

            Try

                'check if any project is present in the current solution
                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                Dim oEH As New ErrorHandling.BulkProcessor( _
                                            g_dteMain, _
                                            g_addinMain, _
                                            g_oAppSettings_HKCU, _
                                            g_oAppSettings_HKLM, _
                                            g_oDbServer _
                                            )

                Call Timers_FullStop(False, True)
                Call oEH.Remove()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.RemoveTryCatchBulk_Menu", ex)

            Finally

                ' Runs on every exit from the Try, including the early exit when no project is
                ' open.
                Call Timers_StartIfNecessary(False, True)

            End Try

        End Sub

        ''' <summary>
        ''' Same as RemoveTryCatchBulk except that it calls RemoveUnattended. Like the bulk
        ''' handlers, it checks for an open project rather than an active document, unlike
        ''' InsertTryCatchBlocks_CW.
        ''' </summary>
        Private Sub RemoveTryCatchBulk_CW()

            Try

                'check if any project is present in the current solution
                If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

                Dim oEH As New ErrorHandling.BulkProcessor( _
                                            g_dteMain, _
                                            g_addinMain, _
                                            g_oAppSettings_HKCU, _
                                            g_oAppSettings_HKLM, _
                                            g_oDbServer _
                                            )

                Call Timers_FullStop(False, True)
                Call oEH.RemoveUnattended()

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.RemoveTryCatchBulk_CW", ex)

            Finally

                Call Timers_StartIfNecessary(False, True)

            End Try

        End Sub

        ''' <summary>
        ''' Passes False to EncloseEachLineInTryCatch to use the default template. The Specific_Menu
        ''' variant passes True and adds a re-entry guard.
        ''' </summary>
        Private Sub EncloseEachLineInDefaultTryCatch_Menu()

            Try

                'Check for the current active document
                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    Call Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oEH As New ErrorHandling.ErrorHandling( _
                                                    g_dteMain, _
                                                    g_addinMain, _
                                                    g_oAppSettings_HKCU, _
                                                    g_oAppSettings_HKLM, _
                                                    g_oDbServer, _
                                                    g_WindowHandler _
                                                )

                Call oEH.EncloseEachLineInTryCatch(False)

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.EncloseEachLineInDefaultTryCatch_Menu", ex)

            End Try

        End Sub

        ''' <summary>
        ''' Uses the same guard pattern as the specific-selection handler but without DoEvents. The
        ''' flag still blocks a second call made before the first has returned.
        ''' </summary>
        Private Sub EncloseEachLineInSpecificTryCatch_Menu()

            Static bEncloseEachLineInSpecificTryCatch_Menu_Running As Boolean

            If bEncloseEachLineInSpecificTryCatch_Menu_Running = True Then Exit Sub
            Try

                bEncloseEachLineInSpecificTryCatch_Menu_Running = True

                'Check for the current active document
                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, Globals.ELanguageType.eltVBasic) = False Then
                    Call Globals.Utils.StdNoDocActiveMessage(False)
                    Exit Sub
                End If

                Dim oEH As New ErrorHandling.ErrorHandling( _
                                                    g_dteMain, _
                                                    g_addinMain, _
                                                    g_oAppSettings_HKCU, _
                                                    g_oAppSettings_HKLM, _
                                                    g_oDbServer, _
                                                    g_WindowHandler _
                                                    )

                Call oEH.EncloseEachLineInTryCatch(True)

            Catch ex As SyvoRixException

                Throw

            Catch ex As Exception

                Call Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrErrorHandling.EncloseEachLineInSpecificTryCatch_Menu_", ex)

            Finally

                bEncloseEachLineInSpecificTryCatch_Menu_Running = False

            End Try

        End Sub

#End Region

#Region " Obsolete methods "

        ''' <summary>
        ''' Shows or hides the two line-number buttons inside the exception-blocks popup of cbMain,
        ''' following the ShowLN value under Settings\Toolbars in the HKCU store. Only the first
        ''' popup whose accName matches is changed.
        ''' </summary>
        Public Sub ShowHideObsoleteCommands(ByVal oDTE As DTE2, ByVal oAddin As AddIn, ByVal cbMain As Microsoft.VisualStudio.CommandBars.CommandBar)

            ' With On Error Resume Next, a failing statement is skipped and execution continues at
            ' the next one. A control that cannot be read does not stop the loop, and no error
            ' reaches the caller.
            On Error Resume Next

            If cbMain Is Nothing Then Exit Sub

            Dim bShowLN As Boolean
            ' GetSetting is given 0 as its default, and the result is converted to Boolean. A
            ' missing or 0 value hides the buttons, and a nonzero value such as 1 shows them.
            bShowLN = CType(g_oAppSettings_HKCU, DraraRen._CAppSettings).GetSetting("Settings\Toolbars", "ShowLN", 0)

            Dim cbc As Microsoft.VisualStudio.CommandBars.CommandBarControl

            For Each cbc In cbMain.Controls
                ' The compared text carries no ampersand, unlike the caption given to
                ' AddPopupMenu. Because And does not short-circuit, both the name and the Type are
                ' read for every control.
                If StrComp(cbc.accName, "'Try...Catch' Exception Blocks") = 0 And cbc.Type = Microsoft.VisualStudio.CommandBars.MsoControlType.msoControlPopup Then
                    ' The Type test above ensures that this implicit conversion to CommandBarPopup
                    ' is applied only to a popup control.
                    Dim cbp As Microsoft.VisualStudio.CommandBars.CommandBarPopup = cbc
                    Dim cbci As Microsoft.VisualStudio.CommandBars.CommandBarControl
                    Dim sCN As String
                    For Each cbci In cbp.Controls
                        ' Buttons are matched by their command name rather than their caption, so
                        ' a changed caption or access key does not affect which buttons are shown
                        ' or hidden.
                        sCN = CommandbarGlobals.GetCommandNameFromControl(oDTE, oAddin, cbci)
                        If StrComp(sCN, "InsertLineNumbers") = 0 Or StrComp(sCN, "RemoveLineNumbers") = 0 Then
                            cbci.Visible = bShowLN
                        End If
                    Next
                    ' Ends the outer loop after the first matching popup, so any later popup with
                    ' the same name is left alone.
                    Exit For
                End If
            Next

        End Sub

        ''' <summary>
        ''' Registers the two line-number commands, adds their buttons to the first matching popup
        ''' in cbMain, and then returns. The empty Catch discards any exception, so a failure
        ''' part-way keeps whatever was already added and the caller is not told.
        ''' </summary>
        Public Sub CodeSMART2007Beta2Update(ByVal cbMain As Microsoft.VisualStudio.CommandBars.CommandBar)

            Try

                Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertLineNumbers", "Insert &Line Numbers...", "Inserts Line Numbers at a specified scope", Globals.EResImage.eciNone)
                Call Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Removes Line Numbers from a specified scope", Globals.EResImage.eciNone)

                Dim cbc As Microsoft.VisualStudio.CommandBars.CommandBarControl
                For Each cbc In cbMain.Controls
                    If StrComp(cbc.accName, "'Try...Catch' Exception Blocks") = 0 And cbc.Type = Microsoft.VisualStudio.CommandBars.MsoControlType.msoControlPopup Then
                        Dim cbp As Microsoft.VisualStudio.CommandBars.CommandBarPopup = cbc
                        ' The buttons go on cbp.CommandBar, the bar owned by the popup control,
                        ' which is the same kind of target UISetup_AddToMenu fills.
                        Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbp.CommandBar, "InsertLineNumbers", "Insert &Line Numbers...", "Inserts Line Numbers at a specified scope", Globals.EResImage.eciNone, True)
                        Call Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbp.CommandBar, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Removes Line Numbers from a specified scope", Globals.EResImage.eciNone)
                        Exit Sub
                    End If
                Next

            Catch ex As Exception

            End Try

        End Sub

#End Region

    End Class

End Namespace
