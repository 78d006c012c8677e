' Builds the add-in's 'Try...Catch' and line-number UI in the Visual Studio automation model
' (DTE): a popup menu, two toolbar icons and two code-window buttons, plus command registrations
' used for keyboard binding. Each entry carries a command name string that HandleCommand later
' maps to a private handler. Every handler checks its context first: an active Visual Basic
' document or an open project. It then builds a worker object from the shared global DTE, add-in,
' settings and database objects and runs one operation on it. Some handlers use per-command busy
' flags to block re-entry, and the bulk handlers pause and restart timers around their work.
Option Strict On
Option Explicit On 

Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualBasic

Namespace AppCommandbars

    ''' <summary>
    ''' Holds no data of its own beyond the busy flags; every UI and worker call reads the shared
    ''' globals (g_dteMain, g_addinMain, settings, database server), so those must be set up before
    ''' any method here runs.
    ''' </summary>
    Friend Class CbrErrorHandling

#Region " Command Panel Start "

        ''' <summary>
        ''' Creates the popup under ParentCommandbar and fills it with nine buttons. The command
        ''' name in each AddButton call must match a Case label in HandleCommand, or a click on that
        ''' button is reported as unhandled.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            Dim CodeErrorHandlingPopup As CommandBar

            'Create PopupMenu
            CodeErrorHandlingPopup = CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "'Try...Catch' Excep&tion Blocks", "AXCS162b", True, 0)

            ' Only the four 'Enclose...' commands take a keyboard shortcut string from
            ' g_oKeybShortcuts; the bulk, line-number and template buttons below pass an empty
            ' shortcut.
            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "EncloseSelectionInDefaultTryCatch", "Enclose Selection in &Default 'Try...Catch'", "Encloses the selected code into the default 'Try..Catch' block", CType(-1, EResImage), "", False, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInDefaultTryCatch), 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "EncloseSelectionInSpecificTryCatch", "Enclose Selection in &Specific 'Try...Catch'", "Encloses the selected code into a specific 'Try..Catch' block", EResImage.eciTryCatchManager, "", False, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch), 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "EncloseEachLineInDefaultTryCatch", "Enclose &Each Line in Default 'Try...Catch'", "Encloses each line in the selected code into the default 'Try..Catch' block", CType(-1, EResImage), "", True, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInDefaultTryCatch), 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "EncloseEachLineInSpecificTryCatch", "Enclose E&ach Line in Specific 'Try...Catch'", "Encloses each line in the selected code into a specific 'Try..Catch' block", CType(-1, EResImage), "", False, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInSpecificTryCatch), 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "InsertTryCatchMemberBlocks", "&Insert 'Try...Catch' Member Block(s)...", "Inserts 'Try...Catch' Member Block(s) at a specified scope", EResImage.eciTryCatchBulk, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "RemoveTryCatchMemberBlocks", "&Remove 'Try...Catch' Member Block(s)...", "Removes 'Try...Catch' Member Block(s) from a specified scope", CType(-1, EResImage), "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "InsertLineNumbers", "Insert &Line Numbers...", "Inserts Line Numbers at a specified scope", CType(-1, EResImage), "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Removes Line Numbers from a specified scope", CType(-1, EResImage), "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, CodeErrorHandlingPopup, "CustomizeTryCatchTemplates", "&Customize the 'Try...Catch' Templates...", "Opens the 'Try..Catch' Templates Manager", EResImage.eciTryCatchManager, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
        End Sub

        ''' <summary>
        ''' Registers eleven named commands, one for each Case in HandleCommand. That includes the
        ''' two code-window variants ending in "CW", which have no button on the popup menu but are
        ''' placed on code-window bars by UISetup_AddToCodeWindowMenu.
        ''' </summary>
        Public Sub UISetup_AddCommands()
            'add commands for usage in keyboard customization settings
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseSelectionInDefaultTryCatch", "Enclose Selection in &Default 'Try...Catch'", "Encloses the selected code into the default 'Try..Catch' block", CType(-1, EResImage), g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInDefaultTryCatch))

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseSelectionInSpecificTryCatch", "Enclose Selection in &Specific 'Try...Catch'", "Encloses the selected code into a specific 'Try..Catch' block", EResImage.eciTryCatchManager, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch))

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseEachLineInDefaultTryCatch", "Enclose &Each Line in Default 'Try...Catch'", "Encloses each line in the selected code into the default 'Try..Catch' block", CType(-1, EResImage), g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInDefaultTryCatch))

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "EncloseEachLineInSpecificTryCatch", "Enclose E&ach Line in Specific 'Try...Catch'", "Encloses each line in the selected code into a specific 'Try..Catch' block", CType(-1, EResImage), g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInSpecificTryCatch))

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertTryCatchMemberBlocks", "&Insert 'Try...Catch' Member Block(s)...", "Inserts 'Try...Catch' Member Block(s) at a specified scope", EResImage.eciTryCatchBulk, "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertTryCatchMemberBlocksCW", "&Insert 'Try...Catch' Member Block(s)", "Inserts 'Try...Catch' member block(s) in the current method/class/namespace or full document", EResImage.eciTryCatchBulk, "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveTryCatchMemberBlocks", "&Remove 'Try...Catch' Member Block(s)...", "Removes 'Try...Catch' Member Block(s) from a specified scope", CType(-1, EResImage), "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveTryCatchMemberBlocksCW", "&Remove 'Try...Catch' Member Block(s)", "Removes 'Try...Catch' Member Block(s) from the current method/class/namespace or full document", CType(-1, EResImage), "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertLineNumbers", "Insert &Line Numbers...", "Inserts Line Numbers at a specified scope", CType(-1, EResImage), "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Removes Line Numbers from a specified scope", CType(-1, EResImage), "")

            CmbUtils.AddCommand(g_dteMain, g_addinMain, "CustomizeTryCatchTemplates", "&Customize the 'Try...Catch' Templates...", "Opens the 'Try..Catch' Templates Manager", EResImage.eciTryCatchManager, "")
        End Sub

        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            'Add !Error Handling Menu to the toolbar 
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "EncloseSelectionInSpecificTryCatch", "Enclose Selection in a &Specific 'Try...Catch'", "Encloses the selected code into a specific 'Try..Catch' block", EResImage.eciTryCatchManager, "B_5", True, MsoButtonStyle.msoButtonIcon, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch), 0, False, Nothing)

            ' The toolbar gets only two icon-only buttons, 'Enclose Selection in Specific' and the
            ' bulk 'Insert', under the same command names the popup menu uses, so both route to
            ' the same handlers.
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertTryCatchMemberBlocks", "&Insert 'Try...Catch' Member Block(s)...", "Inserts 'Try..Catch' Member Block(s) at a specified scope", EResImage.eciTryCatchBulk, "B_6", False, MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)

        End Sub

        Public Sub SetToolbarButtonsVisibility()

            With g_oAppSettings_HKCU
            End With
        End Sub

#End Region

#Region " Code Window Start "

        ''' <summary>
        ''' Adds the same two buttons to both the code-window bar and its popup bar. A Nothing bar
        ''' is skipped by the overload's guard, so one missing bar doesn't stop the other.
        ''' </summary>
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)
            'Add commandbar buttons to Code Window
            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)
        End Sub

        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Friend Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)
            ' A missing command bar is not an error here; the method simply adds nothing.
            If ParentCommandbar Is Nothing Then Exit Sub

            'Add button to the CodeWindow
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "InsertTryCatchMemberBlocksCW", "&Insert 'Try...Catch' Member Block(s)", "Inserts 'Try...Catch' member block(s) in the current method/class/namespace or full document", EResImage.eciTryCatchBulk, "CodeSMART_D_2", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

            'Add button to the CodeWindow
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "RemoveTryCatchMemberBlocksCW", "&Remove 'Try...Catch' Member Block(s)", "Removes 'Try...Catch' member block(s) from the current method/class/namespace or full document", CType(-1, EResImage), "CodeSMART_D_7", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

        End Sub

        Public Sub SetEditCommandButtonsVisibility()

            With g_oAppSettings_HKCU

            End With
        End Sub

#End Region

#Region " CommandBar Handlers "
        ''' <summary>
        ''' Returns True for every listed name, even when the handler exited early, showed an error
        ''' message, or was blocked by its busy flag. Only names not listed return False.
        ''' Custom-type exceptions rethrown by a handler pass through this method to its caller.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            Dim blnRet As Boolean = True

            Select Case CmdName

                Case "EncloseSelectionInDefaultTryCatch"
                    EncloseSelectionInDefaultTryCatch()

                Case "EncloseSelectionInSpecificTryCatch"
                    EncloseSelectionInSpecificTryCatch()

                Case "InsertTryCatchMemberBlocks"
                    InsertTryCatchBulk()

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

                Case Else
                    blnRet = False
            End Select

            Return blnRet

        End Function

        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Private Sub InsertLineNumbers()
            ' Uses the language check as its guard, then creates a fresh worker, initialises it
            ' from the globals and asks it to insert line numbers without user interaction.
            Dim oEH As AxCsEHNet2K5.CEH
            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                oEH = New AxCsEHNet2K5.CEH
                oEH.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam)
                ' The inner Finally makes Shutdown run even when the insert throws; the exception
                ' then reaches the outer Catch blocks after cleanup.
                Try
                    oEH.InsertLNUnattended(0)
                Finally
                    oEH.Shutdown()
                End Try
                oEH = Nothing

            Catch ex As SyvoRixException
                ' SyvoRixException goes up to the caller unchanged. Any other exception is shown
                ' through ExceptionMessage and then dropped.
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.InsertLineNumbers", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same guard, create and Init order as InsertLineNumbers, then asks the worker
        ''' to remove line numbers and shuts it down.
        ''' </summary>
        Private Sub RemoveLineNumbers()
            Dim oEH As AxCsEHNet2K5.CEH
            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                oEH = New AxCsEHNet2K5.CEH
                oEH.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam)
                oEH.RemoveLNUnattended(0)
                oEH.Shutdown()
                oEH = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.RemoveLineNumbers", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shares one worker method with the 'specific' variant below; this path passes False and
        ''' the specific one passes True. A new worker is built on each call, so no state carries
        ''' over between runs.
        ''' </summary>
        Private Sub EncloseSelectionInDefaultTryCatch()
            Dim oEHFix As ErrorHandling.ErrorHandling

            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                oEHFix = New SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEHFix.EncloseSelectionInTryCatch(False)

                oEHFix = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.EncloseSelectionInDefaultTryCatch", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Busy flag for EncloseSelectionInSpecificTryCatch. While it is True, further calls return
        ''' at once; its Finally resets it.
        ''' </summary>
        Dim m_blnIsWorking_EncloseSelectionInSpecificTryCatch As Boolean

        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Private Sub EncloseSelectionInSpecificTryCatch()
            Dim oEHFix As ErrorHandling.ErrorHandling
            ' This check sits before the Try, so an early return here does not reach the Finally
            ' and does not clear a flag owned by the call still running.
            If m_blnIsWorking_EncloseSelectionInSpecificTryCatch Then Return
            Try
                m_blnIsWorking_EncloseSelectionInSpecificTryCatch = True
                ' DoEvents lets queued window messages run while the flag is already True. A
                ' second click handled during this pump, or during any dialog the worker shows,
                ' hits the check above and returns.
                System.Windows.Forms.Application.DoEvents()

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    ' A Return inside the Try still runs the Finally, so the flag is cleared even
                    ' when no Visual Basic document is active.
                    Return
                End If

                oEHFix = New SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEHFix.EncloseSelectionInTryCatch(True)

                oEHFix = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.EncloseSelectionInSpecificTryCatch", ex)
            Finally
                m_blnIsWorking_EncloseSelectionInSpecificTryCatch = False
            End Try
        End Sub

        ''' <summary>
        ''' Busy flag for TryCatchTemplatesManager; it is set and cleared the same way as the one
        ''' for EncloseSelectionInSpecificTryCatch.
        ''' </summary>
        Dim m_blnIsWorking_TryCatchTemplatesManager As Boolean

        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Private Sub TryCatchTemplatesManager()
            Dim oEHFix As ErrorHandling.ErrorHandling

            ' Unlike the enclose commands, opening the templates manager does not check for an
            ' active document, so it works with no code window open.
            If m_blnIsWorking_TryCatchTemplatesManager Then Return
            Try
                m_blnIsWorking_TryCatchTemplatesManager = True
                System.Windows.Forms.Application.DoEvents()

                oEHFix = New SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEHFix.OpenTryCatchTemplatesManager()

                oEHFix = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.TryCatchTemplatesManager", ex)
            Finally
                m_blnIsWorking_TryCatchTemplatesManager = False
            End Try
        End Sub

        '®®®®®®®®®®®®®®®®®®®®®®®®®®®®

        Dim m_blnIsWorking_InsertTryCatchBulk As Boolean
        ''' <summary>
        ''' Sets its busy flag before the Try. The early Exit Sub when no project is open still
        ''' passes through the Finally, which clears the flag and calls Timers_StartIfNecessary on
        ''' every path, including ones where Timers_FullStop never ran.
        ''' </summary>
        Private Sub InsertTryCatchBulk()
            Dim oInstance As ErrorHandling.BulkProcessor

            If m_blnIsWorking_InsertTryCatchBulk Then
                Return
            Else
                m_blnIsWorking_InsertTryCatchBulk = True
            End If
            Try

                ' The bulk insert needs an open project rather than an active Visual Basic
                ' document, so it can run with no code window focused.
                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                oInstance = New ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)
                ' Timers are stopped only after the worker is built and just before Insert runs.
                ' The Finally calls the restart with the same three arguments, so the two calls
                ' stay paired.
                Timers_FullStop(False, True, False)
                oInstance.Insert()

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.InsertTryCatchBulk_Menu", ex)
            Finally
                m_blnIsWorking_InsertTryCatchBulk = False
                Timers_StartIfNecessary(False, True, False)
            End Try
        End Sub

        ''' <summary>
        ''' The code-window insert uses the Visual Basic language check rather than the project
        ''' check. It stops no timers and has no busy flag, so it runs in full on every call.
        ''' </summary>
        Private Sub InsertTryCatchBlocks_CW()
            Dim oEH As ErrorHandling.BulkProcessor

            Try
                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                oEH = New ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)
                oEH.InsertUnattended()
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.InsertTryCatchBlocks_CW", ex)
            End Try
        End Sub

        '®®®®®®®®®®®®®®®®®®®®®®®®®®®®

        Private Sub RemoveTryCatchBulk()
            Dim oInstance As ErrorHandling.BulkProcessor

            Try
                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                oInstance = New ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)

                Timers_FullStop(False, True, False)
                oInstance.Remove()


            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.RemoveTryCatchBulk_Menu", ex)
            Finally
                Timers_StartIfNecessary(False, True, False)
            End Try
        End Sub

        ''' <summary>
        ''' Although it is the code-window counterpart of InsertTryCatchBlocks_CW, this handler
        ''' checks for an open project instead of the document language, and it stops and restarts
        ''' timers around RemoveUnattended.
        ''' </summary>
        Private Sub RemoveTryCatchBulk_CW()
            Dim oEH As ErrorHandling.BulkProcessor

            Try
                If Globals.Utils.IsProjectOpen(g_dteMain, False) = False Then
                    Exit Sub
                End If

                oEH = New ErrorHandling.BulkProcessor(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer)

                Timers_FullStop(False, True, False)
                oEH.RemoveUnattended()

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.RemoveTryCatchBulk_CW", ex)
            Finally
                Timers_StartIfNecessary(False, True, False)
            End Try
        End Sub

#End Region

#Region " Helper Functions "
        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Private Sub EncloseEachLineInDefaultTryCatch_Menu()
            ' Builds a new worker and calls its per-line enclose method with False.
            ' EncloseEachLineInSpecificTryCatch_Menu calls the same method with True.
            Dim oEH As SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling

            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                oEH = New SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEH.EncloseEachLineInTryCatch(False)

                oEH = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.EncloseEachLineInDefaultTryCatch_Menu", ex)

            End Try
        End Sub

        '®®®®®®®®®®®®®®®®®®®®®®®®®®®®

        Dim m_blnIsWorking_EncloseEachLineInSpecificTryCatch As Boolean

        ' ®®®®®®®®®®®®®®®®®®®®®®®®®

        Private Sub EncloseEachLineInSpecificTryCatch_Menu()
            ' Guarded by m_blnIsWorking_EncloseEachLineInSpecificTryCatch, declared just above, so
            ' it can't re-enter while a run is in progress.
            Dim oEH As SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling

            ' The flag is tested and set before the Try, so a blocked call returns without
            ' touching it. Once set, every later path, including the language-check Return, runs
            ' the Finally and resets it.
            If m_blnIsWorking_EncloseEachLineInSpecificTryCatch Then
                Return
            Else
                m_blnIsWorking_EncloseEachLineInSpecificTryCatch = True

            End If
            Try

                If Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltVBasic) = False Then
                    Globals.Utils.StdNoDocActiveMessage(False)
                    Return
                End If

                oEH = New SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
                oEH.EncloseEachLineInTryCatch(True)

                oEH = Nothing

            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrErrorHandling.EncloseEachLineInSpecificTryCatch_Menu_", ex)
            Finally
                m_blnIsWorking_EncloseEachLineInSpecificTryCatch = False
            End Try
        End Sub

        ''' <summary>
        ''' Shows or hides the two line-number buttons inside the existing 'Try...Catch' popup
        ''' according to the user's setting. Other items in the popup are left as they are.
        ''' </summary>
        Public Sub ShowHideObsoleteCommands(ByVal oDTE As DTE, ByVal oAddin As AddIn, ByVal cbMain As CommandBar)
            Dim blnShowLN As Boolean
            ' On Error Resume Next makes any control that throws while being read or changed skip
            ' that statement, so the loop continues.
            On Error Resume Next 'in case the commands don't exist in a particular menu

            If cbMain Is Nothing Then Exit Sub

            ' A missing "ShowLN" setting falls back to 0, which converts to False and hides the
            ' buttons. A stored 1, or any other non-zero value, converts to True and shows them.
            blnShowLN = CType(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "ShowLN", 0), Boolean)

            ' Each top-level control is matched by its accessible name and popup type. Only the
            ' first match is processed because of the Exit For.
            For Each oCtl As CommandBarControl In cbMain.Controls
                If oCtl.accName = "'Try...Catch' Exception Blocks" And oCtl.Type = MsoControlType.msoControlPopup Then
                    For Each oInnerCtl As CommandBarControl In CType(oCtl, CommandBarPopup).Controls

                        ' The inner control is matched by its command name, not its caption, so
                        ' renamed captions don't affect which buttons are toggled.
                        Select Case CmbUtils.GetCommandNameFromControl(oDTE, oAddin, oInnerCtl)

                            Case "InsertLineNumbers", "RemoveLineNumbers"
                                oInnerCtl.Visible = blnShowLN

                        End Select

                    Next
                    Exit For
                End If
            Next

        End Sub

        ''' <summary>
        ''' Registers the two line-number commands and appends their buttons to an existing
        ''' 'Try...Catch' popup found by name under cbMain. If no popup matches, the commands are
        ''' registered but no buttons are added.
        ''' </summary>
        Public Sub CodeSMART2007Beta2Update(ByVal cbMain As CommandBar)

            ' The empty Catch swallows every exception here, including a Nothing cbMain failing in
            ' the For Each, so this step never interrupts the caller.
            Try

                CmbUtils.AddCommand(g_dteMain, g_addinMain, "InsertLineNumbers", "Insert &Line Numbers...", "Inserts Line Numbers at a specified scope", CType(-1, EResImage), "")

                CmbUtils.AddCommand(g_dteMain, g_addinMain, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Removes Line Numbers from a specified scope", CType(-1, EResImage), "")

                ' 'Try...Catch' Exception Handling
                For Each oCtl As CommandBarControl In cbMain.Controls
                    ' Finds the popup the same way ShowHideObsoleteCommands does. Both buttons go
                    ' onto the popup's own CommandBar, and the loop stops after the first match.
                    If oCtl.accName = "'Try...Catch' Exception Blocks" And oCtl.Type = MsoControlType.msoControlPopup Then
                        Dim oPopup As CommandBarPopup
                        oPopup = CType(oCtl, CommandBarPopup)

                        CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup.CommandBar, "InsertLineNumbers", "Insert &Line Numbers...", "Inserts Line Numbers at a specified scope", CType(-1, EResImage), "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

                        CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup.CommandBar, "RemoveLineNumbers", "Remo&ve Line Numbers...", "Removes Line Numbers from a specified scope", CType(-1, EResImage), "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)

                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

        End Sub


#End Region

    End Class
End Namespace
