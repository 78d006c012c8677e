' Registers the AutoText, SmartComplete and Code Library manager commands with the IDE, adds them
' as menu buttons with captions and as icon-only buttons on the Standard toolbar, and routes
' invoked command names to handlers that open each manager. HandleCommand is the dispatcher, and
' it only recognises the command names used in the registration calls, so those strings must stay
' identical everywhere. Each window handler guards itself with its own class-level flag, so a call
' that arrives while an earlier one has not returned is ignored. SyvoRixException propagates to
' the caller, while any other exception is reported through ExceptionMessage and swallowed.
Option Strict Off
Option Explicit On

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Namespace AppCommandbars
    Friend Class CbrManagers
        Private m_wndCSM As EnvDTE.Window
#Region " Commandbar Setup Implementation "
        ''' <summary>
        ''' Each button reuses a command name from UISetup_AddCommands, so a click comes back to
        ''' HandleCommand under that same name.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            'Add buttons to Menu (View -> Other SyvoRix windows\)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AutoTextManager", "&AutoText Manager...", "Opens the 'AutoText Manager' window", EResImage.eciAutoTextManager, "AXCS100b", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "SmartCompleteManager", "S&martComplete Manager...", "Opens the 'SmartComplete Manager' window", EResImage.eciTextSuggest, "AXCS109", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing)
            ' The shortcut string comes from the same g_oKeybShortcuts lookup used in
            ' UISetup_AddCommands, so the menu button and the command report the same binding.
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CodeLibraryManager", "Code &Library Explorer", "Opens the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, "AXCS110", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.csConn_CodeLibrary), 0, False, Nothing)
        End Sub

        Public Sub UISetup_AddCommands()
            'Note: most of these are just aliases. Common commands are added in CAppConnector class.
            'AutoText related
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "AutoTextManager", "&AutoText Manager...", "Opens the 'AutoText Manager' window", EResImage.eciAutoTextManager, "")
            'SmartComplete related
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "SmartCompleteManager", "S&martComplete Manager...", "Opens the 'SmartComplete Manager' window", EResImage.eciTextSuggest, "")
            CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeLibraryManager", "Code &Library Explorer", "Opens the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.csConn_CodeLibrary))
        End Sub

        ''' <summary>
        ''' msoButtonIcon shows only the image on the toolbar, but the caption and tooltip are still
        ''' passed to AddButton.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            'Add buttons to Standard toolbar
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "AutoTextManager", "&AutoText Manager...", "Opens the 'AutoText Manager' window", EResImage.eciAutoTextManager, "C_1", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "SmartCompleteManager", "S&martComplete Manager...", "Opens the 'SmartComplete Manager' window", EResImage.eciTextSuggest, "C_7", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
            CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "CodeLibraryManager", "Code &Library Explorer", "Opens the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, "C_2", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon, "", 0, False, Nothing)
        End Sub

        Public Sub SetToolbarButtonsVisibility()
            With g_oAppSettings_HKCU
            End With
        End Sub

        Public Sub SetEditCommandButtonsVisibility()
            With g_oAppSettings_HKCU
            End With
        End Sub

        ''' <summary>
        ''' Returns True when the name belongs to this class and False otherwise, so the caller can
        ''' offer the name to other handlers. For example, "CodeLibraryManager" runs
        ''' CodeLibraryManager and yields True, while an unknown name yields False and runs nothing.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            ' The True preset covers every matched case, including one whose handler caught and
            ' reported an exception.
            HandleCommand = True

            Select Case CmdName
                Case "AutoTextManager"
                    AutoText()
                Case "CodeLibraryManager"
                    CodeLibraryManager()
                Case "SmartCompleteManager"
                    TextSuggest()
                Case "UIStdPropsManager"
                    UIStdProps()
                Case Else
                    Return False
            End Select
        End Function
#End Region

        ''' <summary>
        ''' One flag per handler, kept at class level so it persists between calls; each flag is
        ''' read and written only by its own handler.
        ''' </summary>
        Dim mbIsInTextSuggest As Boolean
        Dim mbIsInAutoText As Boolean
        Dim mbIsInCodeLib As Boolean

        Private Sub TextSuggest()
            ' Returns at once if an earlier call to this handler is still in progress.
            If mbIsInTextSuggest Then Exit Sub
            Try
                mbIsInTextSuggest = True
                g_oCodeManagers.ShowTextSuggestManager()
            Catch exAll As SyvoRixException
                ' SyvoRixException must be caught before Exception, or the generic handler would
                ' report and swallow it instead of rethrowing.
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrManagers.TextSuggest", ex)
            Finally
                ' The flag is cleared even after an exception or rethrow, so a failure cannot lock
                ' the command out for later calls.
                mbIsInTextSuggest = False
            End Try
        End Sub

        Private Sub AutoText()
            If mbIsInAutoText Then Exit Sub
            Try
                mbIsInAutoText = True
                g_oCodeManagers.ShowAutotextManager()
                ' The items are reloaded only after ShowAutotextManager returns without throwing;
                ' if it throws, the reload is skipped.
                g_oAutoText.LoadAutoTextItems()
            Catch exAll As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrManagers.AutoText", ex)
            Finally
                mbIsInAutoText = False
            End Try
        End Sub

        Private Sub CodeLibraryManager()
            If mbIsInCodeLib Then Exit Sub
            Try
                mbIsInCodeLib = True
                g_oCodeManagers.ShowCodeLibraryManager()
            Catch exAll As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrManagers.CodeLibraryManager", ex)
            Finally
                mbIsInCodeLib = False
            End Try
        End Sub

        ''' <summary>
        ''' Unlike the other handlers, this one has no re-entrancy flag and builds a fresh form on
        ''' every call.
        ''' </summary>
        Private Sub UIStdProps()
            Dim frmUIC As DesignerAnalyzer.UIStdPropsForm

            Try
                frmUIC = New DesignerAnalyzer.UIStdPropsForm
                ' The form is shown only when Init returns True. Init receives the IDE object, the
                ' user settings and the database objects.
                If frmUIC.Init(g_dteMain, g_oAppSettings_HKCU, g_oDBEngine, g_oWorkspace, g_oDbServer.gDbTeam) Then
                    frmUIC.ShowForm()
                End If
                ' Shutdown runs whether or not Init succeeded, but it is skipped if an exception
                ' is thrown before this line.
                frmUIC.Shutdown()
                frmUIC = Nothing
            Catch exAll As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrManagers.UIStdProps", ex)
            End Try
        End Sub
    End Class
End Namespace
