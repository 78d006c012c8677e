' Builds and maintains the add-in's place in the Visual Studio command bars, and routes executed
' commands to the code that handles them. MainCommandbar owns one helper per feature group. Setup
' registers the commands first, then fills the main menu, three editor context menus, the designer
' context menu, four toolbars, the tool-window bars and the result-pane menu, calling each helper
' at the matching step. Initialize checks a hidden placeholder bar and reruns setup when that bar
' is damaged or a stored flag asks for it, then restores the visibility that Shutdown saved.
' HandleCommand strips the add-in prefix and offers the name to the explorers, then to a list of
' fixed names, then to each helper and finally to the active result pane.
Imports Microsoft.VisualStudio.CommandBars

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports CyvaTor

Namespace AppCommandbars
    Friend Class MainCommandbar
        ''' <summary>
        ''' One helper per feature group. At each setup stage the same instance is asked to register
        ''' its commands or to add itself to the main menu, toolbars or context menus, and
        ''' HandleCommand later asks it to claim command names. Because one object serves every
        ''' stage, a helper's registered names and its menu entries stay tied together.
        ''' </summary>
        Dim oCbrExtendedFind As CbrExtendedFind
        Dim oCbrOutlining As CbrOutlining
        Dim oCbrCloseWindows As CbrCloseWindows
        Dim oCbrWindowLayouts As CbrWindowLayouts
        Dim oCbrCodeBuilders As CbrCodeBuilders
        Dim oCbrAdvCodeBuilders As CbrAdvCodeBuilders
        Dim oCbrErrorHandling As CbrErrorHandling
        Dim oCbrMcpBuffers As CbrMcpBuffers
        Dim oCbrCommentingTools As CbrCommentingTools
        Dim oCbrXMLComments As CbrXMLComments
        Dim oCbrBookmarks As CbrBookmarks
        Dim oCbrCodeFlow As CbrCodeFlow
        Dim oCbrManagers As CbrManagers
        Dim oCbrDesignerTools As CbrDesignerTools
        Dim oCbrCustomCode As CbrCustomCode
        Dim oCbrStandards As CbrStandardNames

        ''' <summary>
        ''' Every helper is created here, before any other method can run. All sixteen fields are
        ''' therefore non-Nothing for the object's lifetime, and the setup, dispatch and visibility
        ''' code below uses them without null checks.
        ''' </summary>
        Public Sub New()
            oCbrManagers = New CbrManagers
            oCbrExtendedFind = New CbrExtendedFind
            oCbrErrorHandling = New CbrErrorHandling
            oCbrWindowLayouts = New CbrWindowLayouts
            oCbrMcpBuffers = New CbrMcpBuffers
            oCbrCommentingTools = New CbrCommentingTools
            oCbrXMLComments = New CbrXMLComments
            oCbrOutlining = New CbrOutlining
            oCbrCodeBuilders = New CbrCodeBuilders
            oCbrAdvCodeBuilders = New CbrAdvCodeBuilders
            oCbrCloseWindows = New CbrCloseWindows
            oCbrDesignerTools = New CbrDesignerTools
            oCbrCustomCode = New CbrCustomCode
            oCbrStandards = New CbrStandardNames
            oCbrBookmarks = New CbrBookmarks
            oCbrCodeFlow = New CbrCodeFlow
        End Sub

#Region "UI Setup (CommandBar creation, first Add-In activation, etc)"
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_CreateFakeObjects()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Creates a "fake" command, added to a special discarded fake commandbar, needed to
            'inhibit Visual Studio IDE updating commands on the CodeSMART commandbars...
            'Note: this feature affects only Visual Studio with a version which permits commandbar
            '      items to automatically be removed (that is, VS 2008 and upper versions).
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "Fake", "fake", "", EResImage.eciNone)
            Dim oFakeCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
            Dim oFakePopup As Microsoft.VisualStudio.CommandBars.CommandBar
            ' The bar and popup names here must match those that AreFakeCommandbarObjectsOkay
            ' looks up. The command name must match the ProgID-qualified name that IsFakeCommandOK
            ' checks. If they drift apart, every startup would see the placeholder as missing and
            ' rerun setup.
            oFakeCmbr = Globals.CmbUtils.GetCommandbar(g_dteMain, "Fake - by CodeSMART", True)
            oFakePopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, oFakeCmbr, "Fake")
            ' The placeholder popup gets one button bound to the placeholder command.
            ' AreFakeCommandbarObjectsOkay later counts the popup's controls, and an empty popup
            ' is reported as code 4.
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oFakePopup, _
                                       "Fake", "Fake", "", EResImage.eciNone)
        End Sub
        ''' <summary>
        ''' Reports whether the placeholder command is registered under '&lt;ProgID&gt;.Fake'. Only
        ''' the Else branch of UISetup calls it, to decide whether all commands must be registered
        ''' again.
        ''' </summary>
        Private Function IsFakeCommandOK() As Boolean
            'Checks if the fake command was already created:
            Dim oCmdFake As EnvDTE.Command = Nothing
            Try
                ' Commands.Item throws for an unknown name. The empty Catch turns that into the
                ' final Return False, so a throw and a Nothing result both mean the command is
                ' missing.
                oCmdFake = g_dteMain.Commands.Item(g_addinMain.ProgID & ".Fake")
                Return Not (oCmdFake Is Nothing)
            Catch
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Checks the placeholder structure in a fixed order and stops at the first problem,
        ''' leaving a code in ErrorCode: 1 means the bar is missing, 2 the popup is missing, 3 the
        ''' popup was disabled, 4 the popup is empty, and 0 means all is present. Initialize passes
        ''' any non-zero code on to UISetup, where only code 2 suppresses the splash.
        ''' </summary>
        Private Function AreFakeCommandbarObjectsOkay(ByRef ErrorCode As Integer) As Boolean
            'CodeSMART is designed to support manual (human-based) commandbar changes by the users; such
            'a feature is meant to help advanced users to auto-setup the commandbars as preferred.
            'That is not possible to implement if the CodeSMART fake command is hidden or if the
            'CodeSMART fake commandbar items are not enabled (this could happen, for example, if an advanced
            'user incorrectly uses the VS commandbars customization axis; if so, CodeSMART must handle the situation
            'and re-enable all fake commandbars items).
            'Comment this proc or set its return value always True to inhibit this corrective system.

            'Commandbars (and/or commandbar items) are checked only once (at VS environment startup);
            'but note that, in any case, the user can hide the fake command or disable the fake commandbar
            'items. This should NOT be done because CodeSMART is designed to notice these situations and to
            'allow the fake command to be visible and the relevant fake commandbar items be enabled (also
            'if manually disabled by the user).
            Dim oFakeCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
            Dim oFakePopup As Microsoft.VisualStudio.CommandBars.CommandBar

            'Check for the commanbar:
            oFakeCmbr = Globals.CmbUtils.GetCommandbar(g_dteMain, "Fake - by CodeSMART", False)
            ' The bar is looked up with creation turned off, so a missing bar stays Nothing here
            ' and is reported rather than silently rebuilt.
            If (oFakeCmbr Is Nothing) Then
                ErrorCode = 1
                Return False
            End If
            'Check for the popup in the commanbar:
            oFakePopup = Globals.CmbUtils.GetPopupMenu(oFakeCmbr, "Fake")
            ' GetPopupMenu is only reached when the bar exists. A bar without its popup gives code
            ' 2, which leads to the quieter repair path without a splash.
            If (oFakePopup Is Nothing) Then
                ErrorCode = 2
                Return False
            Else
                ' All three statements after Then belong to the single-line If, so an enabled
                ' popup skips every one of them. A disabled popup is re-enabled here as a side
                ' effect, yet it is still reported as code 3, so setup runs again anyway.
                If (Not oFakePopup.Enabled) Then oFakePopup.Enabled = True : ErrorCode = 3 : Return False
            End If
            'Check for the popup controls:
            If (oFakePopup.Controls.Count = 0) Then
                ' An empty popup means the placeholder button is gone. Code 4 leads to a full
                ' rerun with the splash shown and all commands registered again.
                ErrorCode = 4
                Return False
            End If
            'All OK:
            ErrorCode = 0
            ' This is the only path that returns True, and it leaves ErrorCode at 0, so the caller
            ' can read the value on every path.
            Return True
        End Function
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Sub UISetup(Optional ByVal IsUISetupLoadingMode As Boolean = True, Optional ByVal ErrorCode As Integer = 0)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oSplash As CSplash = Nothing
            ' UISetup has no Catch. An exception from any step leaves the method once the Finally
            ' has closed the splash, and it reaches the caller, although most of the steps catch
            ' and report their own errors.
            Try
                ' ErrorCode 2 is the only value that suppresses the splash. The value 0 from a
                ' default call, -1 from the RunUISetup path, and 1, 3 or 4 from the consistency
                ' check all show it.
                Dim bDisplaySplash As Boolean = (ErrorCode <> 2)
                If bDisplaySplash Then
                    oSplash = New CSplash
                    ' The splash gets 8 as its first argument. That matches the eight oSplash.Inc
                    ' calls below, and every one of them runs whenever the splash is shown.
                    oSplash.Init(8, ErrorCode)
                    oSplash.Show()
                End If
                '
                If bDisplaySplash Then oSplash.Inc("Creating CodeSMART helper objects...")
                ' The placeholder command, bar, popup and button are requested at the start of
                ' every run. A repair run therefore restores whichever of them the consistency
                ' check found missing before the menus are built.
                UISetup_CreateFakeObjects()
                '
                If (IsUISetupLoadingMode Or bDisplaySplash) Then
                    'Note: this block is always executed at Visual Studio startup:
                    If bDisplaySplash Then oSplash.Inc("Adding CodeSMART commands...")
                    ' Whenever the splash is shown this branch is taken, so codes 1, 3, 4 and -1
                    ' register every command again even in repair mode. Only code 2 combined with
                    ' IsUISetupLoadingMode False reaches the Else branch, where commands are added
                    ' again only if the placeholder command itself is missing.
                    Me.UISetup_AddCommands()
                Else
                    'Note: This block executes ONLY:
                    '      - the first time CodeSMART tries to insert the codecontrol bar in DTE;
                    '         this can be avoided manually setting the RunUISetup flag to 1.
                    '      - if the internal consistency of the commandbars is lost due to user incorrect
                    '        commandbars customization (i.e. some fake command is hidden or some custom
                    '        commandbar does not exist; that's why the function has this name...)
                    '        in such a case, commands are added again and all missing commandbars recreated.
                    '      - if this sub argument (IsUISetupLoadingMode) is False and the commandbar tree is
                    '        corrupted.
                    '      Note: this should never occur, but, if it happens, the UI setup gives a chance to
                    '      CodeSMART to restore the internal consistency of the commandbars; this can also
                    '      be useful to anticipate some commandbar updates.
                    If Not Me.IsFakeCommandOK Then Me.UISetup_AddCommands()
                End If
                '
                If bDisplaySplash Then oSplash.Inc("Creating main menu...")
                ' The main menu is filled on every run. GetMainCommandbar finds the existing
                ' top-level menu or creates it, and items are added in the order the calls below
                ' are made.
                UISetup_CreateMenuBar()
                '
                If bDisplaySplash Then oSplash.Inc("Adding CodeSMART specific entries to the code editor context menu...")
                ' The three editor context menus are handled one after another. Each method
                ' catches and reports its own exceptions, so a failure on the code window bar does
                ' not stop the XAML or script menus.
                UISetup_CreateCodeWindowCommandbars()
                UISetup_CreateXamlEditorCommandbars()
                UISetup_CreateJScriptEditorCommandbars()
                '
                If bDisplaySplash Then oSplash.Inc("Adding CodeSMART specific entries to the Windows Forms designer context menu...")
                ' For the designer only the 'Selection' bar is touched, and its entries come
                ' entirely from the designer tools helper.
                UISetup_CreateDesignerCommandbars()
                '
                If bDisplaySplash Then oSplash.Inc("Creating CodeSMART toolbars...")
                ' The toolbars come after the context menus. A missing toolbar is created by
                ' GetToolbarCommandbar and then docked and made visible by FinishToolbarCreation.
                UISetup_CreateToolbars(IsUISetupLoadingMode)
                '
                If bDisplaySplash Then oSplash.Inc("Creating CodeSMART toolwindow commandbars...")
                ' The tool-window bars are built by short-lived explorer and library objects, the
                ' same way UISetup_AddSpecificCommands registers their commands.
                UISetup_CreateSpecificCommandbars()
                '
                If bDisplaySplash Then oSplash.Inc("Creating CodeSMART result window commandbars...")
                ' The result-pane context menu is built last. Its buttons reuse command names
                ' registered by UISetup_AddResultPanesCommands and by the helpers.
                UISetup_CreateResultPanesCommandbars()
                '
                Dim sFileMask As String = "Please_do_NOT_delete_" & g_dteMain.Version.ToString & ".TXT"
                Dim sFilePath As String
                sFilePath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\SyvoRix\CodeSMART 2009 for VS.NET\"
                ' A failure to create the directory is swallowed. If the folder then still doesn't
                ' exist, File.Create below throws and that is swallowed too, so setup finishes
                ' without the marker.
                If (Not System.IO.Directory.Exists(sFilePath)) Then
                    Try
                        System.IO.Directory.CreateDirectory(sFilePath)
                    Catch ex As Exception
                    End Try
                End If
                sFilePath = sFilePath & sFileMask
                Try
                    ' File.Create makes a new file or truncates an existing one to zero length.
                    ' Close releases the returned stream at once, so no handle stays open on the
                    ' file.
                    System.IO.File.Create(sFilePath).Close()
                Catch ex As Exception
                End Try
            Finally
                ' This runs on every exit path, including after a throw, so a shown splash is
                ' always closed and released. oSplash stays Nothing when ErrorCode was 2, and then
                ' there is nothing to close.
                If (Not (oSplash Is Nothing)) Then
                    oSplash.CloseIt()
                    oSplash.Shutdown()
                    oSplash = Nothing
                End If
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_AddCommands()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Me.UISetup_AddGeneralCommands()
            ' Registration runs in three groups. The general group also covers each helper's own
            ' commands; the tool-window commands and the result-pane commands shared by all panes
            ' follow it.
            Me.UISetup_AddSpecificCommands()
            Me.UISetup_AddResultPanesCommands()
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_AddGeneralCommands()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Add-in specific commands:
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeExplorer", "&Code Explorer", "Open the 'Code Explorer' window", _
                            EResImage.eciCodeExplorer, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer))
            ' Only this command and the Code Explorer command get shortcut text from
            ' g_oKeybShortcuts. The XAML and script variants below are registered without any.
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "SynchronizeInCodeExplorer", "&Synchronize in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", _
                            EResImage.eciCodeExplorer, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.SelectInCodeExplorer))
            ' Separate names are registered for the XAML and script context menus, whose buttons
            ' bind them further down. HandleCommand routes all three synchronize names to one
            ' handler.
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "SynchronizeInCodeExplorerXAML", "&Synchronize XAML in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", _
                            EResImage.eciCodeExplorer)

            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "SynchronizeInCodeExplorerJScript", "&Synchronize JScript in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", _
                            EResImage.eciCodeExplorer)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerExplorer", "De&signer Explorer", "Open the 'Designer Explorer' window", _
                            EResImage.eciDesignerExplorer)
            ' Helper registration is interleaved with the add-in's own AddCommand calls. Routing
            ' in HandleCommand depends on the command names, not on the order they were registered
            ' in.
            oCbrCodeFlow.UISetup_AddCommands()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeViewAssistant", "Code View Assista&nt...", "Open the 'Code View Assistant' dialog option", _
                            EResImage.eciCodeViewAssistant)
            '
            oCbrBookmarks.UISetup_AddCommands()
            ' Each helper registers the commands it later claims in its own HandleCommand. A name
            ' used by a helper's menu entry must be registered through that helper's
            ' UISetup_AddCommands.
            oCbrOutlining.UISetup_AddCommands()
            oCbrExtendedFind.UISetup_AddCommands()
            oCbrManagers.UISetup_AddCommands()
            oCbrStandards.UISetup_AddCommands()
            oCbrCodeBuilders.UISetup_AddCommands()
            oCbrAdvCodeBuilders.UISetup_AddCommands()
            oCbrCustomCode.UISetup_AddCommands()
            oCbrMcpBuffers.UISetup_AddCommands()
            oCbrErrorHandling.UISetup_AddCommands()
            oCbrCommentingTools.UISetup_AddCommands()
            oCbrXMLComments.UISetup_AddCommands()
            '
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeFormatter", "Code Fo&rmatter...", "Open the 'Code Formatter' wizard", _
                            EResImage.eciCodeReformatter)
            ' CodeFormatterCW is the context-menu variant. HandleCommand sends it to
            ' ReformatCode_CW_Click, which reformats without the wizard, while CodeFormatter opens
            ' the wizard through CodeReformatter_Click.
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeFormatterCW", "&Reformat Code", "Reformat the current method or document", _
                            EResImage.eciCodeReformatter)

            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "SortProcedures", "S&ort Procedures...", "Sort procedures by name and scope", _
                            EResImage.eciProcedureSorter)
            oCbrDesignerTools.UISetup_AddCommands()

            ' The analysis command names match the strings that HandleCommand_ResultPanes compares
            ' with ResultPanes.CurrentPane. For example, 'CodeAnalyzer' selects g_oCodeAnalyzer
            ' there.
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeAnalyzer", "&Code Analyzer...", "Perform a code analysis", _
                            EResImage.eciCodeAnalyzer)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerAnalyzer", "&Designer Analyzer...", "Perform a designer analysis", _
                            EResImage.eciDesignerAnalyzer)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "SpellingChecker", "Spelling C&hecker...", "Check spelling at a specified scope", _
                            EResImage.eciSpellingChecker)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ReviewStrings", "Strings &Review...", "Review strings at a specified scope", _
                            EResImage.eciReviewStrings)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Check definition and in-method comments at a specified scope", _
                            EResImage.eciXMLAnalyzer)

            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "Statistics", "Stat&istics...", "Calculate code statistics", _
                            EResImage.eciCodeStatistics)

            ' The window helpers register here, after the analysis commands. Their menu entries go
            ' into the '&Windows' popup built in UISetup_CreateMenuBar.
            oCbrCloseWindows.UISetup_AddCommands()
            oCbrWindowLayouts.UISetup_AddCommands()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ControlPanel", "CodeSMART Control &Panel...", "Open the CodeSMART Control Panel", _
                            EResImage.eciOptions)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "OnlineDocumentation", "Online Documentation", "Open the online documentation", _
                            EResImage.eciHelp)
            '
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeAnalyzerPane", "&Code Analyzer Results", "Show or set focus to the 'Code Analyzer' result pane", _
                            EResImage.eciCodeAnalyzer)
            ' The '...Pane' commands only bring a result window forward. HandleCommand maps each
            ' one to its own handler, for example 'SpellingCheckerPane' to
            ' cbePaneSpelling_Menu_Click.
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerAnalyzerPane", "&Designer Analyzer Results", "Show or set focus to the 'Designer Analyzer' result pane", _
                            EResImage.eciDesignerAnalyzer)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "SpellingCheckerPane", "&Spelling Checker Results", "Show or set focus to the 'Spelling Checker' result pane", _
                            EResImage.eciSpellingChecker)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ReviewStringsPane", "Strings Re&view Results", "Show or set focus to the 'Strings Review' result pane", _
                            EResImage.eciReviewStrings)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeCommentingAnalyzerPane", "Co&de Commenting Analyzer Results", "Show or set focus to the 'Code Commenting Analyzer' result pane", _
                            EResImage.eciXMLAnalyzer)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        End Sub

        ''' <summary>
        ''' Tool-window objects are created here only to register their commands, and they are
        ''' discarded at once. The instances used for dispatch are the globals that the
        ''' HandleCommand_* functions check.
        ''' </summary>
        Private Sub UISetup_AddSpecificCommands()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oSolutionExplorer As SolExplorer.SolutionExplorer = New SolExplorer.SolutionExplorer(g_dteMain, g_addinMain)
            oSolutionExplorer.UISetup_AddCommands()
            ' Shutdown is called before the reference is dropped, the same as for the code library
            ' below.
            oSolutionExplorer.Shutdown()
            oSolutionExplorer = Nothing

            Dim oCodeLibrary As Various.CodeLibrary = New Various.CodeLibrary(g_dteMain, g_addinMain)
            oCodeLibrary.UISetup_AddCommands()
            oCodeLibrary.Shutdown()
            oCodeLibrary = Nothing

            Dim oDesignerExplorer As Various.SubsystemDesigner.DesignerExplorer = New Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain)
            oDesignerExplorer.UISetup_AddCommands()
            oDesignerExplorer = Nothing
        End Sub

        ''' <summary>
        ''' Registers the result-pane commands once for all panes. Which pane acts on a command is
        ''' decided at run time from ResultPanes.CurrentPane in HandleCommand_ResultPanes.
        ''' </summary>
        Private Sub UISetup_AddResultPanesCommands()
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_BrowseInCode", "Bro&wse In Code", "Browse In Code", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_OpenAll", "&Open All", "Open All", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_LoadFile", "&Load From File", "Load From File", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_SaveFile", "Save &To File...", "Save To File...", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Refresh", "&Refresh", "Refresh", EResImage.eciRefresh)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Clear", "&Clear Results", "Clear Results", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Print", "&Print Preview", "Print Preview", EResImage.eciPrint)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_GroupByField", "&Group By This Field", "Group By This Field", EResImage.eciGroupByThisField)
            ' The name is spelled 'GrouByBox' here and in the matching AddButton below. The string
            ' is the binding key, so both places must use the identical spelling.
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_GrouByBox", "Group &By Box", "Group By Box", EResImage.eciGroupByBox)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_ShowFields", "Show &Fields...", "Show Fields...", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_GroupBy", "Gr&oup By...", "Group By...", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_SortBy", "Sor&t By...", "Sort By...", EResImage.eciNone)
            Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Hide", "&Hide", "Hide", EResImage.eciNone)
        End Sub
        ''' <summary>
        ''' Builds the shared result-pane context menu. It starts with buttons that begin a new
        ''' search or analysis, followed by the pane actions bound to the ResultPane_* commands.
        ''' </summary>
        Private Sub UISetup_CreateResultPanesCommandbars()
            Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
            oCmbr = Globals.CmbUtils.GetCommandbar(g_dteMain, "Result Pane Menu - by CodeSMART", True)
            ' GetCommandbar is asked to create the bar if it is missing. If it still returns
            ' Nothing, no buttons are added and setup carries on.
            If (oCmbr Is Nothing) Then Return
            '
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "FindAndReplace1", "&New Find and Replace...", "New Find and Replace...", EResImage.eciExtendedFind, "", True)
            ' The two find-and-replace buttons share a caption but bind FindAndReplace1 and
            ' FindAndReplace2. These match the two find pane values that HandleCommand_ResultPanes
            ' distinguishes.
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "FindAndReplace2", "New Fi&nd and Replace...", "New Find and Replace...", EResImage.eciExtendedFind2, "", _
                        True, , , , True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "FindBookmarks", "&New Bookmarks Search...", "New Bookmarks Search...", EResImage.eciFindBookmarks, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "CodeAnalyzer", "&New Code Analysis...", "New Code Analysis...", EResImage.eciCodeAnalyzer, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "DesignerAnalyzer", "&New Designer Analysis...", "New Designer Analysis...", EResImage.eciDesignerAnalyzer, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "SpellingChecker", "&New Spelling Check...", "New Spelling Check...", EResImage.eciSpellingChecker, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ReviewStrings", "&New Strings Review...", "New Strings Review...", EResImage.eciReviewStrings, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "CodeCommentingAnalyzer", "&New Code Commenting Analysis...", "New Code Commenting Analysis...", EResImage.eciXMLAnalyzer, "", True)
            ' From here on the buttons bind the ResultPane_* commands registered in
            ' UISetup_AddResultPanesCommands. A caption here may differ from the registered one,
            ' for example '&Load From File...' against '&Load From File'.
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_BrowseInCode", "Bro&wse In Code", "Browse In Code", EResImage.eciNone, "", False, , , 1)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_OpenAll", "&Open All", "Open All", EResImage.eciNone, "", True, , , 2)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_LoadFile", "&Load From File...", "Load From File...", EResImage.eciNone)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_SaveFile", "Save &To File...", "Save To File...", EResImage.eciNone)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_Refresh", "&Refresh", "Refresh", EResImage.eciRefresh, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_Clear", "&Clear Results", "Clear Results", EResImage.eciNone)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_Print", "&Print Preview", "Print Preview", EResImage.eciPrint, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_GroupByField", "&Group By This Field", "Group By This Field", EResImage.eciGroupByThisField, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_GrouByBox", "Group &By Box", "Group By Box", EResImage.eciGroupByBox)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_ShowFields", "Show &Fields...", "Show Fields...", EResImage.eciNone, "", True)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_GroupBy", "Gr&oup By...", "Group By...", EResImage.eciNone)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_SortBy", "Sor&t By...", "Sort By...", EResImage.eciNone)
            Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                        "ResultPane_Hide", "&Hide", "Hide", EResImage.eciNone, "", True)
        End Sub
        ''' <summary>
        ''' Uses the same short-lived pattern as UISetup_AddSpecificCommands, this time asking each
        ''' object to build its own commandbars.
        ''' </summary>
        Private Sub UISetup_CreateSpecificCommandbars()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oSolutionExplorer As SolExplorer.SolutionExplorer = New SolExplorer.SolutionExplorer(g_dteMain, g_addinMain)
            oSolutionExplorer.UISetup_AddCommandbars()
            oSolutionExplorer.Shutdown()
            oSolutionExplorer = Nothing

            Dim oCodeLibrary As Various.CodeLibrary = New Various.CodeLibrary(g_dteMain, g_addinMain)
            oCodeLibrary.UISetup_AddCommandbars()
            oCodeLibrary.Shutdown()
            oCodeLibrary = Nothing

            Dim oDesignerExplorer As Various.SubsystemDesigner.DesignerExplorer = New Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain)
            oDesignerExplorer.UISetup_AddCommandbars()
            oDesignerExplorer = Nothing
        End Sub
        ''' <summary>
        ''' Fills the top-level menu. Items appear in call order, with each helper inserting its
        ''' group between the direct buttons. Any failure is reported once and leaves the items
        ''' added so far; because Protection is set last, the menu then stays customizable.
        ''' </summary>
        Private Sub UISetup_CreateMenuBar()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
                Dim oPopup As Microsoft.VisualStudio.CommandBars.CommandBar
                oCmbr = GetMainCommandbar()
                ' GetMainCommandbar reports its own errors and returns Nothing on failure, in
                ' which case nothing is added.
                If (oCmbr Is Nothing) Then Return
                '
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, "CodeExplorer", "&Code Explorer", "Opens the 'Code Explorer' window", _
                                           EResImage.eciCodeExplorer, "AXCS050", False, MsoButtonStyle.msoButtonIconAndCaption, _
                                           g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer))
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                                           "DesignerExplorer", "De&signer Explorer", "Opens the 'Designer Explorer' window", _
                                           EResImage.eciDesignerExplorer, "AXCS061", False, MsoButtonStyle.msoButtonIconAndCaption)
                ' The helpers receive the menu itself, so their entries sit at top level, unlike
                ' the code builders, which go into a popup.
                oCbrCodeFlow.UISetup_AddToMenu(oCmbr)
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                                           "CodeViewAssistant", "Code View Assista&nt...", "Opens the 'Code View Assistant' dialog option", _
                                           EResImage.eciCodeViewAssistant, "AXCS420", True)
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                oCbrBookmarks.UISetup_AddToMenu(oCmbr)
                oCbrOutlining.UISetup_AddToMenu(oCmbr)
                oCbrExtendedFind.UISetup_AddToMenu(oCmbr)
                oCbrManagers.UISetup_AddToMenu(oCmbr)
                oCbrStandards.UISetup_AddToMenu(oCmbr)
                ' The basic and advanced code builders share one popup instead of adding to the
                ' top-level menu.
                oPopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr, "Code &Builder Tools", "AXCS130", True)
                oCbrCodeBuilders.UISetup_AddToMenu(oPopup)
                oCbrAdvCodeBuilders.UISetup_AddToMenu(oPopup)
                oCbrCustomCode.UISetup_AddToMenu(oCmbr)
                oCbrMcpBuffers.UISetup_AddToMenu(oCmbr)
                oCbrErrorHandling.UISetup_AddToMenu(oCmbr)
                oCbrCommentingTools.UISetup_AddToMenu(oCmbr)
                oCbrXMLComments.UISetup_AddToMenu(oCmbr)
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                                           "CodeFormatter", "Code Fo&rmatter...", "Opens the 'Code Formatter' wizard", _
                                           EResImage.eciCodeReformatter, "AXCS200b", True)
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                                           "SortProcedures", "S&ort Procedures...", "Sort procedures by name and scope", _
                                           EResImage.eciProcedureSorter, "AXCS210")
                oCbrDesignerTools.UISetup_AddToMenu(oCmbr)
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                oPopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr, "R&eview and Analysis Tools", "AXCS310", True)
                ' The review and analysis buttons bind the same command names that HandleCommand
                ' dispatches to the analyzer Click handlers.
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "CodeAnalyzer", "&Code Analyzer...", "Performs Code Analysis", _
                                           EResImage.eciCodeAnalyzer, "AXCS325", True)
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "DesignerAnalyzer", "&Designer Analyzer...", "Opens the Designer Analyzer", _
                                           EResImage.eciDesignerAnalyzer, "AXCS329")
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "SpellingChecker", "Spelling C&hecker...", "Checks Spelling at a Specified Scope", _
                                           EResImage.eciSpellingChecker, "AXCS330b", True)
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "ReviewStrings", "&Strings Review...", "Review Strings at a Specified Scope", _
                                           EResImage.eciReviewStrings, "AXCS332", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, , _
                                           "&Review Strings...")
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Check definition and in-method comments for a Specified Scope", _
                                           EResImage.eciXMLAnalyzer, "AXCS336", , MsoButtonStyle.msoButtonIconAndCaption)
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "Statistics", "Stat&istics...", "Calculates Code Statistics", _
                                           EResImage.eciCodeStatistics, "AXCS340b", True)
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim oPopupW As Microsoft.VisualStudio.CommandBars.CommandBar
                ' A separate variable holds the windows popup, and both window helpers add their
                ' items into it.
                oPopupW = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr, "&Windows", "AXCS370", True)
                oCbrCloseWindows.UISetup_AddToMenu(oPopupW)
                oCbrWindowLayouts.UISetup_AddToMenu(oPopupW)
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                                           "ControlPanel", "CodeSMART Control &Panel...", "Opens the CodeSMART Control Panel", _
                                           EResImage.eciOptions, "AXCS390b", True)
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, _
                                           "OnlineDocumentation", "Online Documentation", "Opens the online documentation", _
                                           EResImage.eciHelp, "AXCS410")
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                oCmbr.Protection = Microsoft.VisualStudio.CommandBars.MsoBarProtection.msoBarNoCustomize
            Catch ex As System.Exception
                ' Also reached when the failure happens before Protection is set, so the menu can
                ' be left customizable.
                Globals.Utils.ExceptionMessage("Exception while creating the main menu.", ex)
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_CreateXamlEditorCommandbars()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                Dim oCtl As Microsoft.VisualStudio.CommandBars.CommandBarControl
                Dim oCmbr, oPopup As Microsoft.VisualStudio.CommandBars.CommandBar
                ' Removes the add-in's earlier entries from the XAML editor context menu, then
                ' adds one synchronize button. A control counts as the add-in's when
                ' GetCommandNameFromControl returns a non-empty name, so other items stay
                ' untouched.
                Dim oCmbrs As Microsoft.VisualStudio.CommandBars.CommandBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                '
                oCmbr = Nothing
                Try
                    oCmbr = oCmbrs.Item("XAML Editor")
                Catch
                End Try
                ' Item throws when no bar has that name. The empty Catch leaves oCmbr Nothing and
                ' the method ends quietly, so an IDE without this menu is skipped.
                If (oCmbr Is Nothing) Then Return
                '
                '==========================
                oPopup = Nothing
                oCtl = Nothing
                Try
                    oPopup = Globals.CmbUtils.GetPopupMenu(oCmbr, "CodeSMART")
                    If (Not (oPopup Is Nothing)) Then
                        ' Indices are walked downward from Count to 1 because deleting a control
                        ' shifts the indices of the ones after it. With three controls, deleting
                        ' index 1 first would move the old index 2 into slot 1, and counting
                        ' upward would skip it.
                        For i As Integer = oPopup.Controls.Count To 1 Step -1
                            oCtl = oPopup.Controls.Item(i)
                            If (Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCtl).Length > 0) Then
                                Try
                                    oCtl.Delete()
                                Catch
                                End Try
                            End If
                        Next
                        ' The popup itself is deleted after its matching items. Errors from each
                        ' Delete are swallowed on their own, and the whole cleanup sits inside one
                        ' Try, so any other failure only cuts the cleanup short.
                        Try
                            oPopup.Delete()
                        Catch
                        End Try
                    End If
                    ' The same downward sweep then runs over the bar's top-level controls,
                    ' removing buttons that an earlier run placed there directly. Reruns therefore
                    ' do not pile up duplicate entries.
                    For i As Integer = oCmbr.Controls.Count To 1 Step -1
                        oCtl = oCmbr.Controls.Item(i)
                        If (Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCtl).Length > 0) Then
                            Try
                                oCtl.Delete()
                            Catch
                            End Try
                        End If
                    Next
                Catch
                End Try
                '==========================
                '
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, "SynchronizeInCodeExplorerXAML", "&Synchronize in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", _
                            EResImage.eciCodeExplorer, "CodeSMART_D_5", True)

            Catch ex As System.Exception
                ' Only failures outside the guarded lookup and cleanup land here, such as a
                ' failing AddButton call.
                Globals.Utils.ExceptionMessage("Exception while creating the XAML editor commandbar buttons.", ex)
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_CreateJScriptEditorCommandbars()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                Dim oCtl As Microsoft.VisualStudio.CommandBars.CommandBarControl
                Dim oCmbr, oPopup As Microsoft.VisualStudio.CommandBars.CommandBar
                ' Follows the same cleanup-and-add sequence as the XAML method. It targets the
                ' 'Script Context' bar and binds the script variant of the synchronize command.
                Dim oCmbrs As Microsoft.VisualStudio.CommandBars.CommandBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                '
                oCmbr = Nothing
                Try
                    oCmbr = oCmbrs.Item("Script Context")
                Catch
                End Try
                If (oCmbr Is Nothing) Then Return
                '
                '==========================
                oPopup = Nothing
                oCtl = Nothing
                Try
                    oPopup = Globals.CmbUtils.GetPopupMenu(oCmbr, "CodeSMART")
                    If (Not (oPopup Is Nothing)) Then
                        For i As Integer = oPopup.Controls.Count To 1 Step -1
                            oCtl = oPopup.Controls.Item(i)
                            If (Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCtl).Length > 0) Then
                                Try
                                    oCtl.Delete()
                                Catch
                                End Try
                            End If
                        Next
                        Try
                            oPopup.Delete()
                        Catch
                        End Try
                    End If
                    For i As Integer = oCmbr.Controls.Count To 1 Step -1
                        oCtl = oCmbr.Controls.Item(i)
                        If (Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCtl).Length > 0) Then
                            Try
                                oCtl.Delete()
                            Catch
                            End Try
                        End If
                    Next
                Catch
                End Try
                '==========================
                '
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr, "SynchronizeInCodeExplorerJScript", "&Synchronize in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", _
                           EResImage.eciCodeExplorer, "CodeSMART_D_5", True)

            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception while creating the JScript editor commandbar buttons.", ex)
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_CreateCodeWindowCommandbars()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' Unlike the XAML and script methods, the 'Code Window' lookup has no guard of its
                ' own. If it fails, the outer Catch reports it and no entries are added.
                Dim oCmbrs As Microsoft.VisualStudio.CommandBars.CommandBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
                Dim oPopupTop As Microsoft.VisualStudio.CommandBars.CommandBar
                Dim oPopup As Microsoft.VisualStudio.CommandBars.CommandBar
                Dim oCtl As Microsoft.VisualStudio.CommandBars.CommandBarControl
                '
                oCmbr = oCmbrs.Item("Code Window")
                '
                '==========================
                oPopupTop = Nothing
                oCtl = Nothing
                Try
                    ' Both a popup and the bar's top level are swept, because the setting below
                    ' decides where entries go and it may differ from the value used on an earlier
                    ' run.
                    oPopupTop = Globals.CmbUtils.GetPopupMenu(oCmbr, "CodeSMART")
                    If (Not (oPopupTop Is Nothing)) Then
                        For i As Integer = oPopupTop.Controls.Count To 1 Step -1
                            oCtl = oPopupTop.Controls.Item(i)
                            If (Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCtl).Length > 0) Then
                                Try
                                    oCtl.Delete()
                                Catch
                                End Try
                            End If
                        Next
                        Try
                            oPopupTop.Delete()
                        Catch
                        End Try
                    End If
                    For i As Integer = oCmbr.Controls.Count To 1 Step -1
                        oCtl = oCmbr.Controls.Item(i)
                        If (Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCtl).Length > 0) Then
                            Try
                                oCtl.Delete()
                            Catch
                            End Try
                        End If
                    Next
                Catch
                End Try
                oPopup = Nothing
                ' SeparateCodeWindowPopup defaults to 0, which puts the entries straight onto the
                ' Code Window bar. A non-zero value creates a popup instead, and since oPopup then
                ' points at it, every call below adds into that popup.
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "SeparateCodeWindowPopup", 0)) Then
                    oPopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr, "&CodeSMART", "", True)
                Else
                    oPopup = oCmbr
                End If
                '==========================
                '
                oCbrExtendedFind.UISetup_AddToCodeWindowMenu(oPopup)
                ' The order of these calls fixes the order of the context-menu entries. Each
                ' helper decides which of its commands appear there.
                oCbrBookmarks.UISetup_AddToCodeWindowMenu(oPopup)
                oCbrCodeFlow.UISetup_AddToCodeWindowMenu(oPopup)
                ' The shortcut text comes from the same g_oKeybShortcuts entry used when the
                ' command was registered, so the menu text and the command show the same keys.
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                           "SynchronizeInCodeExplorer", "&Synchronize in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", _
                                           EResImage.eciCodeExplorer, "CodeSMART_D_5", True, , g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.SelectInCodeExplorer))
                ' The command name passed here is not registered in this class; the button relies
                ' on a command registered elsewhere under that name.
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                            "CodeExp_AddToWorkbenchCW", "&Add to Workbench", "Adds the current code element to Workbench", _
                                            EResImage.eciWorkbench, "CodeSMART_D_15", False)
                oCbrCodeBuilders.UISetup_AddToCodeWindowMenu(oPopup)
                Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                            "CodeFormatterCW", "&Reformat Code", "Reformats the current method or document", _
                                            EResImage.eciCodeReformatter, "CodeSMART_D_6", True)
                oCbrErrorHandling.UISetup_AddToCodeWindowMenu(oPopup)
                oCbrOutlining.UISetup_AddToCodeWindowMenu(oPopup)
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception while creating the code window commandbar buttons.", ex)
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub UISetup_CreateDesignerCommandbars()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                Dim oCmbrs As Microsoft.VisualStudio.CommandBars.CommandBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
                ' A missing 'Selection' bar makes Item throw. The Catch reports it, and the
                ' designer context menu gets no entries.
                oCmbr = oCmbrs.Item("Selection")
                oCbrDesignerTools.UISetup_AddToDesignerMenu(oCmbr)
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception while creating the designer window commandbar buttons.", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Fetches or creates the four toolbars, fills each one that exists, then docks all four.
        ''' All of this shares one Try, so an exception while filling one toolbar skips the
        ''' remaining toolbars and the docking step.
        ''' </summary>
        Private Sub UISetup_CreateToolbars(ByVal IsUISetupLoadingMode As Boolean)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' GetToolbarCommandbar creates a missing toolbar by default and returns Nothing
                ' when lookup or creation fails. That is why each fill below checks for Nothing
                ' first.
                Dim oCmbr1 As Microsoft.VisualStudio.CommandBars.CommandBar = GetToolbarCommandbar("Designer Edit Tools - by CodeSMART")
                Dim oCmbr2 As Microsoft.VisualStudio.CommandBars.CommandBar = GetToolbarCommandbar("Managers and Review Tools - by CodeSMART")
                Dim oCmbr3 As Microsoft.VisualStudio.CommandBars.CommandBar = GetToolbarCommandbar("Code Edit Tools - by CodeSMART")
                Dim oCmbr4 As Microsoft.VisualStudio.CommandBars.CommandBar = GetToolbarCommandbar("Navigation and IDE Tools - by CodeSMART")
                '
                If (Not oCmbr4 Is Nothing) Then
                    ' The buttons use MsoButtonStyle.msoButtonIcon, so the toolbar shows only
                    ' images, unlike the main menu copies, which show icon and caption.
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr4, _
                                                "CodeExplorer", "&Code Explorer", "Opens the 'Code Explorer' window", _
                                                EResImage.eciCodeExplorer, "A_1", False, MsoButtonStyle.msoButtonIcon)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr4, _
                                                "DesignerExplorer", "&Designer Explorer", "Opens the 'Designer Explorer' window", _
                                                EResImage.eciDesignerExplorer, "A_13", False, MsoButtonStyle.msoButtonIcon)
                    oCbrCodeFlow.UISetup_AddToToolbar(oCmbr4)
                    oCbrExtendedFind.UISetup_AddToToolbar(oCmbr4)
                    oCbrOutlining.UISetup_AddToToolbar(oCmbr4)
                    oCbrCloseWindows.UISetup_AddToToolbar(oCmbr4)
                End If
                '
                If (Not oCmbr3 Is Nothing) Then
                    oCbrCodeBuilders.UISetup_AddToToolbar(oCmbr3)
                    oCbrAdvCodeBuilders.UISetup_AddToToolbar(oCmbr3)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr3, _
                                                "CodeFormatter", "Code Fo&rmatter...", "Opens the 'Code Formatter' wizard", _
                                                EResImage.eciCodeReformatter, "B_10", True, MsoButtonStyle.msoButtonIcon)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oCmbr3, _
                                                "SortProcedures", "S&ort Procedures...", "Opens the 'Sort Procedures' wizard", _
                                                EResImage.eciProcedureSorter, "B_11", False, MsoButtonStyle.msoButtonIcon)
                    oCbrErrorHandling.UISetup_AddToToolbar(oCmbr3)
                    Dim oPopup As Microsoft.VisualStudio.CommandBars.CommandBar
                    ' A 'Comment' popup on the code edit toolbar gathers the XML and commenting
                    ' helpers. The variable is local to this block, so the managers block below
                    ' can declare its own oPopup.
                    oPopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr3, "Comment", "B_9")
                    oCbrXMLComments.UISetup_AddToToolbar(oPopup)
                    oCbrCommentingTools.UISetup_AddToToolbar(oPopup)
                End If
                '
                If (Not oCmbr2 Is Nothing) Then
                    oCbrManagers.UISetup_AddToToolbar(oCmbr2)
                    oCbrStandards.UISetup_AddToToolbar(oCmbr2)
                    '
                    Dim oPopup As Microsoft.VisualStudio.CommandBars.CommandBar = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr2, "Reviews", "C_5", True)
                    ' The buttons in these popups pass an empty tag string, unlike the main menu
                    ' copies of the same commands, which carry their own tags.
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "CodeAnalyzer", "&Code Analyzer...", "Performs Code Analysis", _
                                                EResImage.eciCodeAnalyzer, "", False)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "DesignerAnalyzer", "&Designer Analyzer...", "Opens the Designer Analyzer", _
                                                EResImage.eciDesignerAnalyzer, "", False)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "SpellingChecker", "&Spelling Checker...", "Checks Spelling at a Specified Scope", _
                                                EResImage.eciSpellingChecker, "", True)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "ReviewStrings", "&Strings Review...", "Review Strings at a Specified Scope", _
                                                EResImage.eciReviewStrings, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, _
                                                "&Review Strings...")
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Code Commenting Analyzer", _
                                                EResImage.eciXMLAnalyzer, "", False)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "Statistics", "Stat&istics...", "Calculates Code Statistics", _
                                                EResImage.eciCodeStatistics, "", True)
                    '
                    oPopup = Globals.CmbUtils.AddPopupMenu(g_dteMain, oCmbr2, "Results", "C_6")
                    ' The Results popup offers the '...Pane' commands, which only show result
                    ' windows and start no new analysis.
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "CodeAnalyzerPane", "&Code Analyzer Results", "Shows or sets the focus to the 'Code Analyzer' Pane", _
                                                EResImage.eciCodeAnalyzer, "", False)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "DesignerAnalyzerPane", "&Designer Analyzer Results", "Shows or sets the focus to the 'Designer Analyzer' Pane", _
                                                EResImage.eciDesignerAnalyzer, "", False)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "SpellingCheckerPane", "&Spelling Checker Results", "Shows or sets the focus to the 'Spelling Checker' Pane", _
                                                EResImage.eciSpellingChecker, "", True)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "ReviewStringsPane", "Strings Re&view Results", "Shows or sets the focus to the 'Strings Review' Pane", _
                                                EResImage.eciReviewStrings, "", False)
                    Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopup, _
                                                "CodeCommentingAnalyzerPane", "Co&de Commenting Analyzer Results", "Shows or sets the focus to the 'Code Commenting Analyzer' Pane", _
                                                EResImage.eciXMLAnalyzer, "", False)
                End If
                '
                If (Not oCmbr1 Is Nothing) Then
                    oCbrDesignerTools.UISetup_AddToToolbar(oCmbr1)
                End If
                '
                FinishToolbarCreation(oCmbr1)
                ' Docking is called for every toolbar, including any that came back Nothing, and
                ' FinishToolbarCreation ignores those.
                FinishToolbarCreation(oCmbr2)
                FinishToolbarCreation(oCmbr3)
                FinishToolbarCreation(oCmbr4)
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception while creating toolbars.", ex)
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub FinishToolbarCreation(ByVal toolbar As Microsoft.VisualStudio.CommandBars.CommandBar)
            ' With On Error Resume Next, each property assignment that fails is skipped and the
            ' next one is tried, so a bar that refuses a position can still be made visible.
            On Error Resume Next
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If Not toolbar Is Nothing Then
                With toolbar
                    .Position = Microsoft.VisualStudio.CommandBars.MsoBarPosition.msoBarTop
                    .RowIndex = 3
                    .Visible = True
                End With
            End If
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Function GetToolbarCommandbar(ByVal ToolbarName As String, _
                                    Optional ByVal CreateItIfMissing As Boolean = True) As Microsoft.VisualStudio.CommandBars.CommandBar
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar = Nothing
            ' Looks up a toolbar by Name and, unless CreateItIfMissing is False, adds a new
            ' toolbar with that name when none exists. A failure is reported with a message saying
            ' whether lookup or creation failed, and whatever was found so far is returned,
            ' possibly Nothing.
            Dim bCreatedNew As Boolean = False
            Try
                ' This is a linear search over all command bars, and the first bar whose Name
                ' equals ToolbarName wins.
                For Each oCmbx As Microsoft.VisualStudio.CommandBars.CommandBar In CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                    If (oCmbx.Name = ToolbarName) Then
                        oCmbr = oCmbx
                        Exit For
                    End If
                Next
                ' Lookup-only mode, used by SaveRestoreCSCommandbarsVisibility so that saving or
                ' restoring visibility never creates a toolbar.
                If (Not CreateItIfMissing) Then Return oCmbr
                '
                If oCmbr Is Nothing Then
                    bCreatedNew = True
                    ' bCreatedNew is set before this call, so a failure inside AddCommandBar is
                    ' reported as a creation error rather than a lookup error.
                    oCmbr = CType(g_dteMain.Commands.AddCommandBar(ToolbarName, EnvDTE.vsCommandBarType.vsCommandBarTypeToolbar), Microsoft.VisualStudio.CommandBars.CommandBar)
                End If
            Catch ex As System.Exception
                If bCreatedNew Then
                    Globals.Utils.MyExceptionMessage("Error while creating toolbar: " & ToolbarName, ex)
                Else
                    Globals.Utils.MyExceptionMessage("Error while retrieving toolbar: " & ToolbarName, ex)
                End If
            End Try
            Return oCmbr
        End Function

        ''' <summary>
        ''' Finds the add-in's top-level popup on the IDE menu bar, creating it when absent. It
        ''' returns the popup's CommandBar, or Nothing after a reported failure.
        ''' </summary>
        Private Function GetMainCommandbar() As Microsoft.VisualStudio.CommandBars.CommandBar
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Const MENU_NAME_WITHOUT_MNEMONIC As String = "CodeSMART"
            Const MENUBAR_NAME As String = "MenuBar"
            Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar = Nothing
            Dim bCreatedNew As Boolean = False
            Try
                Dim oMenuBar As Microsoft.VisualStudio.CommandBars.CommandBar
                Dim oCmbrs As Microsoft.VisualStudio.CommandBars.CommandBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                oMenuBar = oCmbrs.Item(MENUBAR_NAME)
                For Each oTestCtrl As CommandBarControl In oMenuBar.Controls
                    ' The match compares accName with the name without its ampersand, while the
                    ' creation below prefixes '&' to give the menu a mnemonic.
                    If (oTestCtrl.accName = MENU_NAME_WITHOUT_MNEMONIC) Then
                        oCmbr = CType(oTestCtrl, Microsoft.VisualStudio.CommandBars.CommandBarPopup).CommandBar
                        Exit For
                    End If
                Next
                If (oCmbr Is Nothing) Then
                    bCreatedNew = True
                    ' The new menu is inserted at position Count - 3 of the menu bar. For example,
                    ' with 12 top-level menus it goes in at position 9.
                    oCmbr = CType(g_dteMain.Commands.AddCommandBar("&" & MENU_NAME_WITHOUT_MNEMONIC, EnvDTE.vsCommandBarType.vsCommandBarTypeMenu, _
                                                             oMenuBar, oMenuBar.Controls.Count - 3), Microsoft.VisualStudio.CommandBars.CommandBar)
                End If
            Catch ex As System.Exception
                If bCreatedNew Then
                    Globals.Utils.MyExceptionMessage("Error while creating the CodeSMART menu.", ex)
                Else
                    Globals.Utils.MyExceptionMessage("Error while retrieving the CodeSMART menu.", ex)
                End If
            End Try
            Return oCmbr
        End Function
#End Region

#Region "AutoLoad, Initialization and Shutdown"
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Sub Initialize()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim iError As Integer = 0
            ' Startup entry point. The consistency check runs first, and a failure reruns setup in
            ' repair mode with the error code. The RunUISetup flag is read only when the structure
            ' is intact, so setup runs at most once per start.
            If Not Me.AreFakeCommandbarObjectsOkay(iError) Then
                Me.UISetup(False, iError) 'Re-establishes consistency (e.g., avoids some errors if the user has improperly used the Commandbars Customization tools)
            ElseIf CBool(g_oAppSettings_HKCU.GetSetting("Settings", "RunUISetup", 0)) Then
                ' The flag is cleared before UISetup runs, so a setup that throws is not repeated
                ' automatically on the next start.
                g_oAppSettings_HKCU.SaveSetting("Settings", "RunUISetup", 0) 'if = 1, we execute codecontrolbar UISetup; anyway, set it to zero for the next exec
                UISetup(True, -1)
            End If
            ' The one-time update is called on every start but only acts while its stored flag is
            ' still 1.
            Me.CodeSMART2007Beta2Update()
            '
            'Note: the following is needed to restore "Hide obsolete commands" state:
            Try
                ' A missing menu or any helper failure here is swallowed, so the visibility and
                ' message steps below still run.
                Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar = GetMainCommandbar()
                oCbrDesignerTools.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                oCbrWindowLayouts.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                oCbrStandards.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                oCbrErrorHandling.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
            Catch
            End Try
            '
            If Globals.Utils.AtLeastOneCmbrError Then
                ' Shown once per start when AtLeastOneCmbrError is True after all setup and update
                ' steps have run. The message points the user to a creation log.
                MsgBox("CodeSMART failed adding one or more custom commandbars to " & _
                       "the Visual Studio IDE (mounted commandbars " & _
                       "should be usable though)." & vbCrLf & vbCrLf & "The commandbars creation " & _
                       "log is '{My Documents}\My CodeSMART Files\VS.NET Edition\CmbErrorLog.txt" & _
                       "' - please send this file to SyvoRix for further analysis.", _
                       MsgBoxStyle.Critical, "CodeSMART")
            End If
            ' Visibility is restored last, after any rebuild, so saved states override the Visible
            ' = True that FinishToolbarCreation sets. SaveRestoreCSVisibility defaults to 1, so
            ' this happens unless the setting is turned off.
            If CBool(g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1)) Then
                Me.SaveRestoreCSCommandbarsVisibility(True)
            End If
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub CodeSMART2007Beta2Update()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Note: runs only once (the setting is reset afterwards) and lets the error handling
            '      commands and the Code Explorer update their commandbar entries to this release.
            Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
            Try
                ' The flag is read with a default of 1, so a missing value counts as pending. It
                ' is cleared before the work, so a failure is not retried, and all errors are
                ' swallowed.
                If CBool(g_oAppSettings_HKCU.GetSetting("Settings", "CodeSMART2007Beta2Update", 1)) Then
                    g_oAppSettings_HKCU.SaveSetting("Settings", "CodeSMART2007Beta2Update", 0)
                    oCmbr = GetMainCommandbar()
                    oCbrErrorHandling.CodeSMART2007Beta2Update(oCmbr)
                    ' The Code Explorer part runs only if g_oSolExp already exists at this point
                    ' during startup.
                    If Not g_oSolExp Is Nothing Then g_oSolExp.CodeSMART2007Beta2Update(oCmbr)
                End If
            Catch
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Sub SaveRestoreCSCommandbarsVisibility(ByVal bStartup As Boolean)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Note: this function manages to correctly save/restore the commandbar visibility; while
            'the visibility is automatically correctly managed by each commandbar (toolbar or pull
            'down menu), there's a bug which does not save/restore the CodeSMART entry in the main
            'VS menu and also some quick code window menu entries.
            '
            Dim oCmcbr As Microsoft.VisualStudio.CommandBars.CommandBar
            ' Called with True at startup and False at shutdown. Startup shows the add-in's
            ' main-menu entry, restores each toolbar from its saved flag and shows its
            ' context-menu entries. Shutdown stores each toolbar's visibility first, then hides
            ' the toolbars, the menu entry and the context-menu entries.
            Dim sCmbrx As String = String.Empty
            Dim sBaseError As String = "Exception while " & IIf(bStartup, "restoring", "saving").ToString & " CodeSMART commandbars visibility "
            ' Every section has its own Try, so one failing bar does not stop the rest. sCmbrx
            ' names the section being processed for the error message, and at shutdown the third
            ' ExceptionMessage argument is True.
            Dim bThrowException As Boolean = (Not bStartup)
            '
            Try
                sCmbrx = "(CodeSMART Main menu)"
                For Each oCtrl As CommandBarControl In CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("MenuBar").Controls
                    If (oCtrl.accName = "CodeSMART") Then
                        ' The entry is matched on the same accessible name GetMainCommandbar uses.
                        ' The loop stops at the first match, so only one entry is toggled.
                        oCtrl.Visible = bStartup
                        Exit For
                    End If
                Next
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
            oCmcbr = Nothing
            Dim sKeyName As String = ""
            Try
                sCmbrx = "(Navigation and IDE Tools - by CodeSMART)"
                ' Lookup only: a toolbar that does not exist is skipped instead of being created.
                oCmcbr = GetToolbarCommandbar("Navigation and IDE Tools - by CodeSMART", False)
                If Not (oCmcbr Is Nothing) Then
                    ' The key is the result of GetToolbarKeyName plus 'Visible'. A toolbar with no
                    ' saved state reads the default 1 and is shown.
                    sKeyName = Me.GetToolbarKeyName(oCmcbr) & "Visible"
                    If bStartup Then
                        oCmcbr.Visible = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKeyName, 1))
                    Else
                        ' IIf returns Object. The value 1 or 0 is stored so that CBool reads it
                        ' back at the next start.
                        g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKeyName, IIf(oCmcbr.Visible, 1, 0))
                        oCmcbr.Visible = False 'in this same case, hides all control toolbars
                    End If
                End If
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
            ' The remaining toolbars repeat exactly the same steps, each under its own key derived
            ' from its name.
            Try
                sCmbrx = "(Managers and Review Tools - by CodeSMART)"
                oCmcbr = GetToolbarCommandbar("Managers and Review Tools - by CodeSMART", False)
                If Not (oCmcbr Is Nothing) Then
                    sKeyName = Me.GetToolbarKeyName(oCmcbr) & "Visible"
                    If bStartup Then
                        oCmcbr.Visible = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKeyName, 1))
                    Else
                        g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKeyName, IIf(oCmcbr.Visible, 1, 0))
                        oCmcbr.Visible = False 'in this same case, hides all control toolbars
                    End If
                End If
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
            Try
                sCmbrx = "(Designer Edit Tools - by CodeSMART)"
                oCmcbr = GetToolbarCommandbar("Designer Edit Tools - by CodeSMART", False)
                If Not (oCmcbr Is Nothing) Then
                    sKeyName = Me.GetToolbarKeyName(oCmcbr) & "Visible"
                    If bStartup Then
                        oCmcbr.Visible = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKeyName, 1))
                    Else
                        g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKeyName, IIf(oCmcbr.Visible, 1, 0))
                        oCmcbr.Visible = False 'in this same case, hides all control toolbars
                    End If
                End If
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
            Try
                sCmbrx = "(Code Edit Tools - by CodeSMART)"
                oCmcbr = GetToolbarCommandbar("Code Edit Tools - by CodeSMART", False)
                If Not (oCmcbr Is Nothing) Then
                    sKeyName = Me.GetToolbarKeyName(oCmcbr) & "Visible"
                    If bStartup Then
                        oCmcbr.Visible = CBool(g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKeyName, 1))
                    Else
                        g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKeyName, IIf(oCmcbr.Visible, 1, 0))
                        oCmcbr.Visible = False 'in this same case, hides all control toolbars
                    End If
                End If
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
            Try
                sCmbrx = "(Code Window menu entries)"
                ' Only controls bound to add-in commands are shown or hidden. sCmbrx is updated
                ' for each control, so an error names the entry involved, and one failure ends
                ' this loop but not the designer section that follows.
                For Each oCmbx As CommandBarControl In CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("Code Window").Controls
                    sCmbrx = "(Code Window menu entries - " & oCmbx.accName & ")"
                    If Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCmbx).Length > 0 Then
                        oCmbx.Visible = bStartup
                    End If
                Next
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
            Try
                sCmbrx = "(Designer menu entries)"
                ' Same sweep on the 'Selection' bar, covering the designer entries added by
                ' UISetup_CreateDesignerCommandbars.
                For Each oCmbx As CommandBarControl In CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("Selection").Controls
                    sCmbrx = "(Designer menu entries - " & oCmbx.accName & ")"
                    If Globals.CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, oCmbx).Length > 0 Then
                        oCmbx.Visible = bStartup
                    End If
                Next
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage(sBaseError & sCmbrx & ".", ex, bThrowException)
            End Try
        End Sub
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Sub Shutdown()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If CBool(g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1)) Then
                ' Saves toolbar visibility and hides the add-in's bars and entries. When
                ' SaveRestoreCSVisibility is 0 nothing is saved or hidden, and Initialize restores
                ' nothing either.
                Me.SaveRestoreCSCommandbarsVisibility(False)
            End If
        End Sub
#End Region

#Region "Command and Add-In specific Handlers"
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Sub HandleCommand(ByVal CmdName As String)
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim sCmdName As String = ""
            ' Strips the '<ProgID>.' prefix by its length: ProgID 'X.Y' with 'X.Y.SortProcedures'
            ' gives 'SortProcedures'. The prefix is not compared, and a CmdName shorter than it
            ' makes Substring throw.
            sCmdName = CmdName.Substring((g_addinMain.ProgID & ".").Length)
            '
            If Me.HandleCommand_CodeExplorer(sCmdName) Then Return
            If Me.HandleCommand_CodeLibrary(sCmdName) Then Return
            If Me.HandleCommand_DesignerExplorer(sCmdName) Then Return
            '
            Select Case sCmdName
                Case "CodeExplorer"
                    CodeExplorer_Click()
                ' All three synchronize variants end in the same handler, whichever editor menu
                ' invoked them.
                Case "SynchronizeInCodeExplorer", "SynchronizeInCodeExplorerXAML", "SynchronizeInCodeExplorerJScript"
                    SelectInCodeExplorer_CW_Click()
                Case "DesignerExplorer"
                    ControlsTree_Click()
                Case "CodeFormatter"
                    CodeReformatter_Click()
                Case "CodeFormatterCW"
                    ReformatCode_CW_Click()
                Case "SortProcedures"
                    SortProcedures_Click()
                Case "DesignerAnalyzer"
                    DesignerAnalyzer_Click()
                Case "CodeAnalyzer"
                    CodeAnalysis_Click()
                Case "SpellingChecker"
                    CheckSpelling_Click()
                Case "ReviewStrings"
                    ReviewStrings_Click()
                Case "CodeCommentingAnalyzer"
                    XMLAnalyzer_Click()
                Case "XMLPreview"
                    PreviewXML_Click()
                Case "Statistics"
                    CodeStatistics_Click()
                Case "ControlPanel"
                    ControlPanel_Click()
                Case "OnlineDocumentation"
                    OnlineDocumentation_Click()
                Case "FindReplace1Pane"
                    cbePaneFindReplace1_Menu_Click()
                Case "FindReplace2Pane"
                    cbePaneFindReplace2_Menu_Click()
                Case "FindReferencesPane"
                    cbePaneFindRefs_Menu_Click()
                Case "FindBookmarksPane"
                    cbePaneFindBookmarks_Menu_Click()
                Case "SpellingCheckerPane"
                    cbePaneSpelling_Menu_Click()
                Case "ReviewStringsPane"
                    cbePaneReviewStrings_Menu_Click()
                Case "CodeCommentingAnalyzerPane"
                    cbePaneXMLAnalyzer_Menu_Click()
                Case "CodeAnalyzerPane"
                    cbePaneCodeAnalyzer_t_Click()
                Case "DesignerAnalyzerPane"
                    cbePaneDesignerAnalyzer_t_Click()
                Case "CodeViewAssistant"
                    CodeViewAssistant_Click()
                Case Else
                    ' Unmatched names go to each helper in turn until one returns True.
                    ' Result-pane commands are tried last, so a helper that claimed a ResultPane_*
                    ' name would take it first.
                    If oCbrExtendedFind.HandleCommand(sCmdName) Then Return
                    If oCbrManagers.HandleCommand(sCmdName) Then Return
                    If oCbrStandards.HandleCommand(sCmdName) Then Return
                    If oCbrCodeBuilders.HandleCommand(sCmdName) Then Return
                    If oCbrBookmarks.HandleCommand(sCmdName) Then Return
                    If oCbrCodeFlow.HandleCommand(sCmdName) Then Return
                    If oCbrAdvCodeBuilders.HandleCommand(sCmdName) Then Return
                    If oCbrCustomCode.HandleCommand(sCmdName) Then Return
                    If oCbrXMLComments.HandleCommand(sCmdName) Then Return
                    If oCbrOutlining.HandleCommand(sCmdName) Then Return
                    If oCbrMcpBuffers.HandleCommand(sCmdName) Then Return
                    If oCbrErrorHandling.HandleCommand(sCmdName) Then Return
                    If oCbrDesignerTools.HandleCommand(sCmdName) Then Return
                    If oCbrCloseWindows.HandleCommand(sCmdName) Then Return
                    If oCbrCommentingTools.HandleCommand(sCmdName) Then Return
                    If oCbrWindowLayouts.HandleCommand(sCmdName) Then Return
                    ' A name nobody claims falls through here and is ignored without any message.
                    If Me.HandleCommand_ResultPanes(sCmdName) Then Return
            End Select
        End Sub
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Function HandleCommand_CodeExplorer(ByVal CmdName As String) As Boolean
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Return Not (g_oSolExp Is Nothing) AndAlso g_oSolExp.HandleCommand(CmdName)
        End Function
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Function HandleCommand_CodeLibrary(ByVal CmdName As String) As Boolean
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Return Not (g_oCodeLibrary Is Nothing) AndAlso g_oCodeLibrary.HandleCommand(CmdName)
        End Function
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Function HandleCommand_DesignerExplorer(ByVal CmdName As String) As Boolean
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Return Not (g_oDesignerExplorer Is Nothing) AndAlso g_oDesignerExplorer.HandleCommand(CmdName)
        End Function
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Function HandleCommand_ResultPanes(ByVal CmdName As String) As Boolean
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim bRet As Boolean
            ' Routes a pane action to the owner of the pane named by ResultPanes.CurrentPane. It
            ' returns False when the pane name is unknown or its owner is Nothing.
            Select Case ResultPanes.CurrentPane
                Case "FindAndReplace1"
                    If (Not (g_oExtFind Is Nothing)) Then
                        ' Only Open All is wrapped: code window processing is paused around it,
                        ' and the Finally restarts it even if the handler throws. The second
                        ' argument selects find pane 1.
                        If (CmdName = "ResultPane_OpenAll") Then
                            Try
                                CodeWindowProcessings_Stop()
                                bRet = g_oExtFind.HandleCommand(CmdName, 1)
                            Finally
                                CodeWindowProcessings_Start()
                            End Try
                            Return bRet
                        Else
                            Return g_oExtFind.HandleCommand(CmdName, 1)
                        End If
                    End If

                ' Identical to pane 1, passing 2 as the pane number.
                Case "FindAndReplace2"
                    If (Not (g_oExtFind Is Nothing)) Then
                        If (CmdName = "ResultPane_OpenAll") Then
                            Try
                                CodeWindowProcessings_Stop()
                                bRet = g_oExtFind.HandleCommand(CmdName, 2)
                            Finally
                                CodeWindowProcessings_Start()
                            End Try
                            Return bRet
                        Else
                            Return g_oExtFind.HandleCommand(CmdName, 2)
                        End If
                    End If

                Case "FindReferences"
                    ' For these panes the owner alone decides the result. A Nothing owner falls
                    ' out of the Select to the final False.
                    If (Not g_oXRefs Is Nothing) Then Return g_oXRefs.HandleCommand(CmdName)
                Case "FindBookmarks"
                    If (Not g_oBmk Is Nothing) Then Return g_oBmk.HandleCommand(CmdName)

                Case "CodeAnalyzer"
                    If Not (g_oCodeAnalyzer Is Nothing) Then Return g_oCodeAnalyzer.HandleCommand(CmdName)
                Case "DesignerAnalyzer"
                    If Not (g_oDesignerAnalyzer Is Nothing) Then Return g_oDesignerAnalyzer.HandleCommand(CmdName)

                Case "ReviewStrings"
                    If Not (g_oRevStr Is Nothing) Then Return g_oRevStr.HandleCommand(CmdName)
                Case "SpellingChecker"
                    If Not (g_oSpChecker Is Nothing) Then Return g_oSpChecker.HandleCommand(CmdName)
                Case "CodeCommentingAnalyzer"
                    If Not (g_oXMLAnalyzer Is Nothing) Then Return g_oXMLAnalyzer.HandleCommand(CmdName)
            End Select
            ' Also reached when a find pane owner is Nothing, since those branches have no Else.
            Return False
        End Function
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Private Function GetToolbarKeyName(ByVal cbx As Microsoft.VisualStudio.CommandBars.CommandBar) As String
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim sKeyName As String = ""
            'The key name is the toolbar name without spaces and without the "-byCodeSMART" suffix:
            sKeyName = Replace(cbx.Name, " ", "")
            ' Spaces are removed first and the suffix literal is then cut from the end. For
            ' example, 'Code Edit Tools' followed by the suffix becomes 'CodeEditTools', while a
            ' name without the suffix just loses its spaces.
            If (Right(sKeyName, "-byCodeSMART".Length).Equals("-byCodeSMART")) Then sKeyName = Left(sKeyName, sKeyName.Length - "-byCodeSMART".Length)
            Return sKeyName
        End Function
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Public Sub InitToolbarsPositionAndVisibility()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '
            On Error Resume Next
            ' On Error Resume Next makes a failing Item lookup skip its assignment, leaving that
            ' variable Nothing. InitToolbarPositionAndVisibility then ignores it, and the later
            ' bars are still processed.
            Dim oCmbr1 As Microsoft.VisualStudio.CommandBars.CommandBar
            Dim oCmbr2 As Microsoft.VisualStudio.CommandBars.CommandBar
            Dim oCmbr3 As Microsoft.VisualStudio.CommandBars.CommandBar
            Dim oCmbr4 As Microsoft.VisualStudio.CommandBars.CommandBar
            '
            Dim oCmbrs As Microsoft.VisualStudio.CommandBars.CommandBars = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)

            oCmbr4 = oCmbrs.Item("Navigation and IDE Tools - by CodeSMART")
            oCmbr3 = oCmbrs.Item("Code Edit Tools - by CodeSMART")
            oCmbr2 = oCmbrs.Item("Managers and Review Tools - by CodeSMART")
            oCmbr1 = oCmbrs.Item("Designer Edit Tools - by CodeSMART")
            ' All four toolbars are given left 0 and the same row and top, and they are placed in
            ' the order 1 to 4.
            InitToolbarPositionAndVisibility(oCmbr1, 0)
            InitToolbarPositionAndVisibility(oCmbr2, 0)
            InitToolbarPositionAndVisibility(oCmbr3, 0)
            InitToolbarPositionAndVisibility(oCmbr4, 0)
        End Sub

        ''' <summary>
        ''' Unlike FinishToolbarCreation, this also sets Top and Left. It has no error trap of its
        ''' own, so a failing property raises into the caller's On Error Resume Next, which skips
        ''' the rest of this call.
        ''' </summary>
        Private Sub InitToolbarPositionAndVisibility(ByVal cbX As Microsoft.VisualStudio.CommandBars.CommandBar, ByVal iLeft As Integer)
            If Not cbX Is Nothing Then
                With cbX
                    .Position = Microsoft.VisualStudio.CommandBars.MsoBarPosition.msoBarTop
                    .RowIndex = 3
                    .Top = 49
                    .Left = iLeft
                    .Visible = True
                End With
            End If
        End Sub

        'Designer Analyzer:
        Private Sub DesignerAnalyzer_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' When no project is open the method returns early, but the Finally still runs
                ' Timers_StartIfNecessary.
                If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Return
                Timers_FullStop(, True)
                g_oDesignerAnalyzer.DoAnalysis(False)
            Catch ex As SyvoRixException
                ' The add-in's own exception type is rethrown unchanged to the caller. Any other
                ' exception is reported here and goes no further.
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.DesignerAnalyzer_Click ()", ex)
            Finally
                ' Timers are restarted on every exit path, whether the analysis succeeded or
                ' failed.
                Timers_StartIfNecessary(, True)
            End Try
        End Sub
        ''' <summary>
        ''' Same flow as DesignerAnalyzer_Click, running the code analyzer instead.
        ''' </summary>
        Private Sub CodeAnalysis_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Return
                Timers_FullStop(, True)
                g_oCodeAnalyzer.DoAnalysis(False)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.CodeAnalysis_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
            End Try
        End Sub
        ''' <summary>
        ''' Guards against re-entry: a second spelling request arriving while one is running returns
        ''' at once. The flag is cleared in the Finally, including after the early return when no
        ''' project is open.
        ''' </summary>
        Private bCheckingSpelling As Boolean
        Private Sub CheckSpelling_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If (bCheckingSpelling) Then Return
            Try
                bCheckingSpelling = True
                If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Return
                Timers_FullStop(, True)
                g_oSpChecker.DoSpelling()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.CheckSpelling_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
                bCheckingSpelling = False
            End Try
        End Sub

        'Code View Assistant:
        Private Sub CodeViewAssistant_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' Opens the code view assistant options and, if they changed, pushes the stored
                ' values to the live CVA engine.
                Dim oOptions As Various.FCVAOptions
                Dim iCVAEnabled As Integer
                Dim iCvaShowBranchLines As Integer
                Dim iCvaShowRHS As Integer
                Dim iCvaRHSCharPos As Integer
                Dim iCvaShowEolDetails As Integer
                '
                oOptions = New Various.FCVAOptions(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_dteMain)
                ' Timers are stopped only when GetOption returns True, but the Finally restarts
                ' them in every case.
                If oOptions.GetOption Then
                    Timers_FullStop(, True)
                    If oOptions.SettingsChanged Then
                        With g_oAppSettings_HKCU
                            ' Values are read back from the settings store with defaults of 1 for
                            ' the four switches and 80 for the column, so a missing RHSCharPos
                            ' gives 80.
                            iCVAEnabled = CInt(.GetSetting("CVA", "Enabled", 1))
                            iCvaShowEolDetails = CInt(.GetSetting("CVA", "ShowEolDetails", 1)) 'match or notmatch
                            iCvaShowBranchLines = CInt(.GetSetting("CVA", "ShowBranchLines", 1)) 'from vb selection to matching vb keyword
                            iCvaShowRHS = CInt(.GetSetting("CVA", "ShowRHS", 1)) 'show right margin
                            iCvaRHSCharPos = CInt(.GetSetting("CVA", "RHSCharPos", 80)) 'start from col n
                        End With
                        'CVA:
                        If (Not g_oCvaEngine Is Nothing) Then
                            ' The settings are applied only when the engine exists; otherwise
                            ' nothing is applied at this point.
                            g_oCvaEngine.ResetCvaSettings(iCVAEnabled, iCvaShowEolDetails, iCvaShowBranchLines, _
                                             iCvaShowRHS, iCvaRHSCharPos)
                        End If
                    End If
                End If
                oOptions = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.CodeViewAssistant_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
            End Try
        End Sub
        'Code Statistics:
        Private bCodeStatistics_Click As Boolean
        Private Sub CodeStatistics_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oStats As AxCsStatsNet2K5.CStatistics
            ' Re-entry guard, the same as in CheckSpelling_Click, cleared in the Finally.
            If bCodeStatistics_Click Then Return
            Try
                bCodeStatistics_Click = True
                If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Return
                oStats = New AxCsStatsNet2K5.CStatistics
                oStats.Init(g_dteMain, 0, g_oAppSettings_HKCU)
                If oStats.GetOption Then
                    Timers_FullStop(, True)
                    ' LastStatisticsScope defaults to '2' and is converted with CShort. A stored
                    ' value that is not numeric makes CShort throw, and the generic Catch reports
                    ' it.
                    oStats.DoAnalyze(CShort(g_oAppSettings_HKCU.GetSetting("CodeAutomation\Statistics", "LastStatisticsScope", "2")))
                End If
                oStats = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeCodeStatistics_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
                bCodeStatistics_Click = False
            End Try
        End Sub
        'Code ReFormatter:
        Private Sub CodeReformatter_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oCfmt As AxCsFormatterNet2K5.CFormatter
            Dim bUsePrivDbEngine As Boolean
            Dim oStatusBar As CyvaTor.CEnvStatusBar
            Try
                If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Return
                ' Both checks return early, and the Finally then still restarts the timers and
                ' code window processing.
                If Not Globals.Utils.IsSupportedProjectInSolution(g_dteMain) Then Return
                '
                oStatusBar = New CyvaTor.CEnvStatusBar
                oStatusBar.Init(g_dteMain, 0, "")
                oStatusBar.SetText("Loading the Code Formatter...")
                oCfmt = New AxCsFormatterNet2K5.CFormatter
                ' DontUsePrivDBEngine defaults to 0, so g_oPrivDBEngine is used unless the setting
                ' is non-zero. SortProcedures_Click and ReformatCode_CW_Click make the same
                ' choice.
                bUsePrivDbEngine = Not CBool(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0))
                If bUsePrivDbEngine Then
                    oCfmt.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
                Else
                    oCfmt.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
                End If
                Timers_FullStop(, True)
                ' Timers and code window processing are both paused for the whole reformat and
                ' restarted together in the Finally.
                CodeWindowProcessings_Stop()
                oCfmt.ReformatCode()
                oCfmt = Nothing
                oStatusBar = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeCodeReformatter_Click ()", ex)
            Finally
                ' The restart happens on every exit path, including the early returns that came
                ' before anything was stopped.
                Timers_StartIfNecessary(, True)
                CodeWindowProcessings_Start()
            End Try
        End Sub
        'Online Documentation:
        Private Sub OnlineDocumentation_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' A new help object is created on each click and opens a fixed topic, and any
                ' failure is reported through the generic handler.
                Dim oSuppGlobal As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal
                oSuppGlobal.InitHtmlHelp()
                oSuppGlobal.htmlhelp.ShowTopic("htm/ChapterIntroducing.htm")
                oSuppGlobal = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeOnlineDocumentation_Click ()", ex)
            End Try
        End Sub
        'Review Auto Backup:
        Private Sub AutoSaveBackup_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' Reconfigures auto-save and restarts it, then restarts auto-backup, in each case
                ' stopping before starting.
                With g_oAutoSave
                    Call .Configure()
                    Call .FullStop()
                    Call .StartIfNecessary()
                End With
                With g_oAutoBackup
                    .FullStop()
                    .StartIfNecessary()
                End With
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeAutoSaveBackup_Click ()", ex)
            End Try
        End Sub

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
#Region "Command Panel"
        ''' <summary>
        ''' Held as a WithEvents field rather than a local, so the ShowCAOprions event raised during
        ''' the dialog reaches oOptions_ShowCAOprions. Each click replaces it with a new instance.
        ''' </summary>
        Private WithEvents oOptions As Options.COptions
        ''' <summary>
        ''' Opens the options dialog. If GetOptions returns True, each subsystem whose change flag
        ''' is set gets refreshed, then auto-backup restarts, the code explorer rebuilds and
        ''' obsolete-command visibility is applied again.
        ''' </summary>
        Private Sub ControlPanel_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_dteMain.StatusBar.Text = "Loading the CodeSMART Control Panel..."
                oOptions = New Options.COptions
                oOptions.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                Timers_FullStop(, True)
                g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)
                '
                If oOptions.GetOptions() Then
                    '=========================================================================
                    If (Not (g_oFormPropertyTipsHook Is Nothing)) Then g_oFormPropertyTipsHook.SetData()
                    '=========================================================================
                    If oOptions.DatabasesModified Then
                        ' With a live code library its own refresh is used; otherwise the database
                        ' server refreshes directly.
                        If (Not (g_oCodeLibrary Is Nothing)) Then
                            g_oCodeLibrary.RefreshContents()
                        Else
                            g_oDbServer.RefreshDatabases()
                        End If
                    End If
                    ' The offline update is restarted only when the update mode changed.
                    If oOptions.UpdateModeChanged Then g_oOfflineUpdate.StartIfNecessary()
                    If oOptions.HighlightModeChanged Then
                        RefreshHighlightingSettings()
                    End If
                    '
                    '===============
                    ' INITIALIZE:
                    '===============
                    'CodeEngine:
                    If oOptions.NameMarkerSettingsChanged Or _
                       oOptions.CVAModeChanged Then
                        ' OptionsChanged runs once if either flag is set, and then each specific
                        ' refresh runs only for its own flag.
                        g_oCodeEngine.OptionsChanged()
                        If oOptions.NameMarkerSettingsChanged Then
                            RefreshNameMarkerSettings()
                        End If
                        If oOptions.CVAModeChanged Then
                            RefreshCVASettings()
                        End If
                    End If
                    'ExtendedFind Colors for Search Text:
                    If oOptions.ColorExtFindChanged Then
                        RefreshColorSettingForExtendedFind()
                    End If
                    If oOptions.DesignerExplorerSettingsChanged Then
                        RefreshDesignerExplorer()
                    End If
                    If oOptions.AutoSyncChanged Then
                        AutoSyncChanged()
                    End If
                    If oOptions.SmartCompleteChanged Then
                        SmartCompleteSettingsChanged()
                    End If
                    ' Auto-text keys, bracket options and the text suggester are reloaded after
                    ' every accepted dialog, whatever changed.
                    g_oAutoText.LoadAutoTextKeys()
                    g_oAutoBrackets.LoadOptions()
                    If (Not g_oTextSuggest Is Nothing) Then
                        g_oTextSuggest.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode)
                    End If
                    '=========================================================================
                    With g_oAutoBackup
                        ' Auto-backup is stopped and started after every accepted dialog.
                        .FullStop()
                        .StartIfNecessary()
                    End With
                    '=========================================================================
                    If (Not g_oSolExp Is Nothing) Then g_oSolExp.Rebuild(True) 'TRUE to sort
                    ' The same four helpers as in Initialize are called, so obsolete-command
                    ' visibility follows any change made in the dialog.
                    Dim oCmbr As Microsoft.VisualStudio.CommandBars.CommandBar
                    oCmbr = GetMainCommandbar()
                    oCbrDesignerTools.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                    oCbrWindowLayouts.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                    oCbrStandards.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                    oCbrErrorHandling.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCmbr)
                End If
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                     "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeControlPanel_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
            End Try
        End Sub
#End Region '============================================================================

        ''' <summary>
        ''' Opens the sort-procedures options. The helper is built with the database engine chosen
        ''' by DontUsePrivDBEngine and with the shared code engine.
        ''' </summary>
        Private Sub SortProcedures_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim bUsePrivDBEngine As Boolean
            Dim oSortProcedures As Various.CSortProcedures
            Try
                If Not Globals.Utils.IsProjectOpen(g_dteMain) Then Return
                If Not Globals.Utils.IsSupportedProjectInSolution(g_dteMain) Then Return
                '
                Try
                    ' The inner Try pauses timers and code window processing, and its Finally
                    ' restarts both before the outer Catch sees any exception.
                    Timers_FullStop(, True)
                    CodeWindowProcessings_Stop()
                    bUsePrivDBEngine = Not CBool(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0))
                    If bUsePrivDBEngine Then
                        oSortProcedures = New Various.CSortProcedures(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine, g_oCodeEngine)
                    Else
                        oSortProcedures = New Various.CSortProcedures(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine, g_oCodeEngine)
                    End If
                    oSortProcedures.GetOptions()
                    oSortProcedures = Nothing
                Catch ex As System.Exception
                    Throw ex
                Finally
                    ' This runs before the exception reaches the outer handlers, so processing is
                    ' running again by the time the error is reported.
                    Timers_StartIfNecessary(, True)
                    CodeWindowProcessings_Start()
                End Try
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeSortProcedures_Click ()", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Nothing happens when g_oSolExp is Nothing.
        ''' </summary>
        Private Sub CodeExplorer_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                If (Not g_oSolExp Is Nothing) Then g_oSolExp.Show()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeCodeExplorer_Click ()", ex)
            End Try
        End Sub
        ''' <summary>
        ''' Nothing happens when g_oDesignerExplorer is Nothing.
        ''' </summary>
        Private Sub ControlsTree_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                If (Not (g_oDesignerExplorer Is Nothing)) Then g_oDesignerExplorer.ShowWindow()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.CbrDesignerTools.cbeControlsTree_m_Click", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Bound to all three synchronize commands; nothing happens when g_oSolExp is Nothing.
        ''' </summary>
        Private Sub SelectInCodeExplorer_CW_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                If (Not (g_oSolExp Is Nothing)) Then g_oSolExp.SynchronizeView()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeSelectInCodeExplorer_CW_Click ()", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Re-entry guard for the strings review. Unlike the analyzers, no open-project check is
        ''' made before the browse starts.
        ''' </summary>
        Private bReviewingStringsConsts As Boolean
        Private Sub ReviewStrings_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If (bReviewingStringsConsts) Then Return
            Try
                bReviewingStringsConsts = True
                Timers_FullStop(, True)
                g_oRevStr.BrowseStringConsts()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.ReviewStrings_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
                bReviewingStringsConsts = False
            End Try
        End Sub

        ''' <summary>
        ''' The pane handlers below share one pattern: show the owner's results, then pass its
        ''' window to g_oToolWindows.AdjustSizeIfNull. The globals are used without null checks, so
        ''' a Nothing owner ends in the generic Catch.
        ''' </summary>
        Private Sub cbePaneFindReplace1_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oExtFind.ShowResults(1)
                g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.ShowPane1_Click ()", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneFindReplace2_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' Same as pane 1, with index 2 and Window2.
                g_oExtFind.ShowResults(2)
                g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.ShowPane2_Click ()", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneFindRefs_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oXRefs.ShowResults()
                g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in:" & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.ShowCrossRefPane_Click ()", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneFindBookmarks_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oBmk.ShowResults()
                g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeShowPane_m_Click", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneCodeAnalyzer_t_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                ' ShowResults gets False here, as in the designer analyzer pane handler.
                g_oCodeAnalyzer.ShowResults(False)
                g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbePaneCodeAnalyzer_t_Click ()", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneDesignerAnalyzer_t_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oDesignerAnalyzer.ShowResults(False)
                g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbePaneDesignerAnalyzer_t_Click ()", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneSpelling_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oSpChecker.ShowResults()
                g_oToolWindows.AdjustSizeIfNull(g_oSpChecker.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeShowSpellingResults_Click ()", ex)
            End Try
        End Sub
        '*********************************************************************************************
        Private Sub cbePaneReviewStrings_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oRevStr.ShowResults()
                g_oToolWindows.AdjustSizeIfNull(g_oRevStr.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.MainCommandbar.ShowReviewStringsResults_Click", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Re-entry guard for the XML preview, cleared in the Finally.
        ''' </summary>
        Private bShowPreviewXML_Click As Boolean
        Private Sub PreviewXML_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If (bShowPreviewXML_Click) Then Return
            Try
                bShowPreviewXML_Click = True
                Timers_FullStop(, True)
                g_oPreviewXML.ShowResults()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.PreviewXML_Click ()", ex)
            Finally
                Timers_StartIfNecessary(, True)
                bShowPreviewXML_Click = False
            End Try
        End Sub

        ''' <summary>
        ''' Re-entry guard for the commenting analyzer, which is reached through the
        ''' CodeCommentingAnalyzer command name.
        ''' </summary>
        Private bShowXMLAnalyzer As Boolean
        Private Sub XMLAnalyzer_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If (bShowXMLAnalyzer) Then Return
            Try
                bShowXMLAnalyzer = True
                Timers_FullStop(, True)
                g_oXMLAnalyzer.Find()
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.XMLAnalyzer_Click", ex)
            Finally
                Timers_StartIfNecessary(, True)
                bShowXMLAnalyzer = False
            End Try
        End Sub

        ''' <summary>
        ''' Shows the XML preview results and passes its window to AdjustSizeIfNull, like the other
        ''' pane handlers.
        ''' </summary>
        Private Sub cbePanePreviewXML_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oPreviewXML.ShowResults()
                g_oToolWindows.AdjustSizeIfNull(g_oPreviewXML.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.MainCommandbar.cbePanePreviewXML_Menu_Click", ex)
            End Try
        End Sub
        ''' <summary>
        ''' Context-menu reformat: there are no project checks, no timer stop and no status text.
        ''' Only code window processing is paused, inside an inner Try, so it restarts even if
        ''' ReformatCodeUnattended throws.
        ''' </summary>
        Private Sub ReformatCode_CW_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim oCfmt As AxCsFormatterNet2K5.CFormatter
            Dim bUsePrivDbEngine As Boolean
            Try
                oCfmt = New AxCsFormatterNet2K5.CFormatter
                bUsePrivDbEngine = Not CBool(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0))
                If bUsePrivDbEngine Then
                    oCfmt.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
                Else
                    oCfmt.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
                End If
                Try
                    CodeWindowProcessings_Stop()
                    oCfmt.ReformatCodeUnattended()
                Finally
                    CodeWindowProcessings_Start()
                End Try
                oCfmt = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.MainCommandbar.cbeCodeReformatter_Click (System.Object, System.Boolean, System.Boolean)", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Bound to CodeCommentingAnalyzerPane; it shows the commenting analyzer results.
        ''' </summary>
        Private Sub cbePaneXMLAnalyzer_Menu_Click()
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Try
                g_oXMLAnalyzer.ShowResults()
                g_oToolWindows.AdjustSizeIfNull(g_oXMLAnalyzer.Window)
            Catch ex As SyvoRixException
                Throw
            Catch ex As System.Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                       "SyvoRix.CodeSMART2008_2K5.Connector.MainCommandbar.cbePaneXMLAnalyzer_Menu_Click", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Raised by the options dialog through the WithEvents field. It opens the code analyzer
        ''' option dialog, using g_oCodeAnalyzer without a null check.
        ''' </summary>
        Private Sub oOptions_ShowCAOprions() Handles oOptions.ShowCAOprions
            g_oCodeAnalyzer.ShowOptionDialog()
        End Sub

#End Region '============================================================================
    End Class
End Namespace
