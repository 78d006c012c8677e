' Builds the add-in's Visual Studio user interface through the EnvDTE CommandBars object model and
' routes each invoked command to the code that carries it out. AddCommands registers named
' commands with the IDE, and it skips the whole registration when a sentinel command named Fake
' already exists. Initialize and AddCommandbars then mount buttons for those names on the main
' menu, the code window and designer context menus, four toolbars and a result-pane popup.
' HandleCommand strips the add-in prefix from an invoked name and tries fixed cases first, then
' each subsystem held in _cbrs in turn, then the current result pane. Shutdown saves toolbar
' visibility before removing the UI, and all of this relies on the shared globals g_dteMain,
' g_addinMain and the settings objects.
Imports EnvDTE
Imports EnvDTE80
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualStudio.CommandBars
Imports System.Windows.Forms
Imports System.Drawing

Imports AxCsFormatterNet10

Imports SyvoRix.VS10X.Common
Imports SyvoRix.CodeSMART10.ExtFind
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.FindRefs
Imports SyvoRix.CodeSMART10.SpChecker
Imports SyvoRix.CodeSMART10.XmlAnalyzer
Imports SyvoRix.CodeSMART10.XmlComments
Imports SyvoRix.CodeSMART10.Standards
Imports SyvoRix.CodeSMART10.Various
Imports SyvoRix.CodeSMART10.Options
Imports SyvoRix.CodeSMART10.VtenGoodies

Imports SID_CodeMarker = SyvoRix.VS10X.CodeMarker.SID_YellowMarkerService
Imports ICodeMarker = SyvoRix.VS10X.CodeMarker.IYellowMarkerService

Imports SID_MethodBlockHighlight = SyvoRix.VS10X.MethodBlockMarker.SID_MethodBlockHighlightService
Imports IMethodBlockHighlight = SyvoRix.VS10X.MethodBlockMarker.IMethodBlockHighlightService

Imports SID_CodeMap = SyvoRix.VS10X.CodeMap.SID_CodeMapControllerService
Imports ICodeMap = SyvoRix.VS10X.CodeMap.ICodeMapControllerService
Imports SID_EditorEnhancer = SyvoRix.VS10X.EditorViewEnhancer.SID_DefinitionsHighlightService
Imports IEditorEnhancer = SyvoRix.VS10X.EditorViewEnhancer.IDefinitionsHighlightService
Imports SID_XComments = SyvoRix.VS10X.XComments.SID_CommentsExtenderService
Imports IXComments = SyvoRix.VS10X.XComments.ICommentsExtenderService
Imports SID_SelectionPopup = SyvoRix.VS10X.SelectionPopup.SID_SelectionPopupControllerService
Imports ISelectionPopup = SyvoRix.VS10X.SelectionPopup.ISelectionPopupControllerService
Imports SID_InsertDebugNames = SyvoRix.VS10X.InsertDebugNames.SID_InsertDebugNamesService
Imports IInsertDebugNames = SyvoRix.VS10X.InsertDebugNames.IInsertDebugNamesService
Imports SID_ScrollMap = SyvoRix.VS10X.ScrollMap.SID_ScrollMapService
Imports IScrollMap = SyvoRix.VS10X.ScrollMap.IScrollMapService
Imports SID_SuperCopyPaste = SyvoRix.VS10X.SuperCopyPaste.SID_SuperCopyPasteService
Imports ISuperCopyPaste = SyvoRix.VS10X.SuperCopyPaste.ISuperCopyPasteService
Imports SyvoRix.CodeSMART10.Utility

Namespace AppCommandbars
#Region "Main menu"
    ''' <summary>
    ''' Every menu, toolbar and dispatch path of the add-in goes through this class, and the same
    ''' _cbrs subsystems are used both to build entries and to handle the commands behind them.
    ''' </summary>
    Friend Class CommandbarSystem
        ''' <summary>
        ''' A subsystem must take part both in the UISetup_* calls and in the Case Else chain of
        ''' HandleCommand; if it only adds menu entries, its buttons show up but nothing handles
        ''' their commands.
        ''' </summary>
        Private _cbrs As New SubsystemCommandbars

        ''' <summary>
        ''' Control name tried first by GetMainMenuCommandbar. If no control answers to this name,
        ''' that method falls back to comparing captions.
        ''' </summary>
        Private Const _S_CS_MENU_NAME As String = "CodeSMARTmenu"

        ''' <summary>
        ''' _cbrs.Init runs in the constructor because Initialize, AddCommands and HandleCommand all
        ''' use _cbrs members without checking for Nothing.
        ''' </summary>
        Public Sub New()
            _cbrs.Init()
        End Sub

        ''' <summary>
        ''' Shared, so callers need no instance. It returns the inner CommandBar of the add-in's
        ''' popup on the IDE's "MenuBar", or Nothing when the bar or popup cannot be found or cast.
        ''' A control-name lookup is tried first, then a scan by caption.
        ''' </summary>
        Public Shared Function GetMainMenuCommandbar() As CommandBar
            Dim cbr As CommandBar
            Try
                ' Any exception from this lookup lands in the outer Catch, which logs it and
                ' returns Nothing.
                cbr = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("MenuBar")


                If cbr Is Nothing Then
                    Xout.LogInf("GetMainMenuCommandbar: Could not get the MenuBar commandbar")
                    Return Nothing
                End If


                Dim cbp As CommandBarPopup = Nothing
                Dim ccbr As CommandBarControl = Nothing

                ' If no control has this name, the exception is swallowed and ccbr stays Nothing,
                ' which sends control to the caption scan below. If a control is found but the
                ' cast throws, ccbr is already set, so the scan is skipped and the method returns
                ' Nothing at the end.
                Try
                    ccbr = cbr.Controls.Item(_S_CS_MENU_NAME)
                    If Not (ccbr Is Nothing) Then
                        cbp = CType(ccbr, CommandBarPopup)
                        If Not (cbp Is Nothing) Then
                            Return cbp.CommandBar
                        Else
                            Xout.LogInf("GetMainMenuCommandbar: found directly, but could not cast to CommandBarPopup")
                            Return Nothing
                        End If
                    End If
                Catch ex As Exception
                End Try

                If ccbr Is Nothing Then
                    'Try less performant, but better procedure
                    For Each ccbr In cbr.Controls
                        ' The comparison includes the accelerator ampersand and is case-sensitive,
                        ' because it has to match exactly the caption _AddMainMenu assigns. The
                        ' scan stops at the first matching control, whether or not the cast
                        ' succeeds.
                        If ccbr.Caption.Equals("&CodeSMART") Then
                            ' A failed cast is swallowed, leaving cbp Nothing, which is logged
                            ' below and ends the search.
                            Try
                                cbp = CType(ccbr, CommandBarPopup)
                            Catch ex As Exception
                            End Try

                            If Not (cbp Is Nothing) Then
                                Return cbp.CommandBar
                            Else
                                Xout.LogInf("GetMainMenuCommandbar: found by walking, but could not cast to CommandBarPopup")
                                Return Nothing
                            End If
                        End If
                    Next
                End If

                ' Reached when neither the name lookup nor the caption scan matched any control on
                ' the menu bar.
                Return Nothing
            Catch ex As Exception
                Xout.LogExc("Error while retrieving the CodeSMART menu.", ex)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Must run after AddCommands has registered the command names. The selection popup handler
        ''' is built from the extended-find and managers subsystems before any bar exists; then the
        ''' bars are mounted, and finally obsolete entries are shown or hidden on the finished main
        ''' menu.
        ''' </summary>
        Public Sub Initialize()

            ' now initalize the toolbars
            oSelectionPopupHandler = New SelectionPopupHandler(_cbrs.oCbrExtendedFind, _cbrs.oCbrManagers)

            ' Passing False marks this as a normal startup build. This call also rewrites the
            ' marker file in the application data folder.
            AddCommandbars(False)

            ' Runs after AddCommandbars because ShowHideObsoleteCommands works on entries already
            ' placed under the main popup. Errors are swallowed so the error summary below still
            ' appears.
            Try
                Dim cbrMain As CommandBar
                cbrMain = GetMainMenuCommandbar()
                If Not (cbrMain Is Nothing) Then

                    _cbrs.oCbrDesignerTools.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMain)
                    _cbrs.oCbrWindowLayouts.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMain)
                    _cbrs.oCbrStandards.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMain)
                    _cbrs.oCbrErrorHandling.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMain)

                End If
            Catch
            End Try

            ' One critical message box summarises bar-creation failures recorded in Globals.Utils
            ' and points the user to the creation log file.
            If Globals.Utils.AtLeastOneCmbrError Then
                MsgBox("CodeSMART failed adding one or more custom commandbars to the Visual Studio IDE (mounted commandbars should be usable though)." & vbCrLf & vbCrLf &
                       "The commandbars creation log is '{My Documents}\My CodeSMART Files\VS.NET Edition\CmbErrorLog.txt'" & " - please send this file to SyvoRix for further analysis.",
                       MsgBoxStyle.Critical, "CodeSMART")
            End If

            ' Reads the same setting as RestoreVisibility and Shutdown, with 1 as the default when
            ' nothing is stored. Nothing here acts on it.
            If g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1) Then
            End If
        End Sub

        ''' <summary>
        ''' Builds every bar in a fixed order: main menu, code window menu, designer menu, toolbars,
        ''' subsystem-specific bars, result pane popup. It then writes an empty marker file named
        ''' after the IDE version. A single Try wraps all of it, so an exception in an early step
        ''' skips the remaining steps and the marker file.
        ''' </summary>
        Public Sub AddCommandbars(Optional IsUISetupLoadingMode As Boolean = True, Optional ErrorCode As Integer = 0)
            ' Duration logging through Xout happens only when this local is True. With False,
            ' every LogDuration call below is skipped.
            Dim bMeasureDurations As Boolean = False
            Try
                If bMeasureDurations Then
                    Xout.LogDurationStart("cbrs")
                End If

                ' Each of these private builders except _AddSpecificCommandbars has its own Try,
                ' so most failures inside a builder are reported there and the next builder still
                ' runs.
                _AddMainMenu()

                If bMeasureDurations Then
                    Xout.LogDurationIntermediate("cbrs", "main menu created")
                End If

                _AddCodeWindowCommandbars()

                If bMeasureDurations Then
                    Xout.LogDurationIntermediate("cbrs", "code window cbrs created")
                End If

                _AddDesignerCommandbars()

                If bMeasureDurations Then
                    Xout.LogDurationIntermediate("cbrs", "designer cbrs created")
                End If

                _AddToolbars()

                If bMeasureDurations Then
                    Xout.LogDurationIntermediate("cbrs", "toolbars created")
                End If

                _AddSpecificCommandbars()

                If bMeasureDurations Then
                    Xout.LogDurationIntermediate("cbrs", "specific cbrs created")
                End If

                _AddResultPanesCommandbars()

                If bMeasureDurations Then
                    Xout.LogDurationIntermediate("cbrs", "result panes cbrs created")
                End If

                ' The name includes the DTE version string; for example, version "10.0" gives
                ' "Please_do_NOT_delete_10.0.TXT", so each IDE version gets its own marker.
                Dim s As String = "Please_do_NOT_delete_" + g_dteMain.Version.ToString + ".TXT"

                Dim sf As String
                ' Per-user roaming application data folder. The path ends in a backslash so the
                ' file name can simply be appended below.
                sf = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\" & "SyvoRix\" & "CodeSMART 10\"

                ' A failure to create the folder is only traced. The file creation below will then
                ' fail as well and is traced separately.
                If Not IO.Directory.Exists(sf) Then
                    Try
                        IO.Directory.CreateDirectory(sf)
                    Catch ex As Exception
                        Trace.Write("UISetup: Could not create directory. Details: " & ex.Message)
                    End Try
                End If

                s = sf & s


                Try
                    ' File.Create returns an open stream and overwrites any existing file. Closing
                    ' it at once releases the handle and leaves an empty file whose presence is
                    ' all that is written.
                    IO.File.Create(s).Close()
                Catch ex As Exception
                    Trace.Write("UISetup: Could not create mark file. Details: " & ex.Message)
                End Try

                If bMeasureDurations Then
                    Xout.LogDurationStop("cbrs")
                End If

            Catch ex As Exception
                ' Catches anything the earlier steps let through, logs it, and leaves whatever
                ' bars were built so far in place.
                Xout.LogExc("CommandbarSystem.AddCommandbars", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Finds or creates the add-in's popup on the active menu bar, then fills it. Items appear
        ''' in the order of the calls below, so moving a call moves the entry in the menu. The popup
        ''' is reused on later runs rather than duplicated.
        ''' </summary>
        Private Sub _AddMainMenu()
            Dim cbpMainMenu As CommandBarPopup
            Dim cbrMainMenu As CommandBar
            Dim cbrToolMenu As CommandBar

            Try
                cbpMainMenu = Nothing
                ' Uses ActiveMenuBar, while GetMainMenuCommandbar looks up "MenuBar" by name. Both
                ' are meant to reach the same main menu, so the caption set here must match what
                ' that method scans for.
                cbrMainMenu = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).ActiveMenuBar

                Try
                    Dim coll As New List(Of CommandBarControl)

                    Dim _cbr As CommandBarControl

                    For Each _cbr In cbrMainMenu.Controls
                        ' The vs10x test lower-cases the caption, so any casing matches. The popup
                        ' test on the next branch is exact and case-sensitive.
                        If _cbr.Caption.ToLower.Equals("vs10x") Then
                            coll.Add(_cbr)
                        ElseIf _cbr.Caption.Equals("&CodeSMART") Then
                            ' Keeps the first control captioned exactly "&CodeSMART" (the caption given
                            ' below), so a rerun reuses the existing popup instead of adding a second one.
                            If cbpMainMenu Is Nothing Then
                                cbpMainMenu = CType(_cbr, CommandBarPopup)
                            End If
                        End If
                    Next

                    If cbpMainMenu Is Nothing Then
                        ' Inserts the new popup before position Count - 4. For example, with 12
                        ' controls it lands at position 8, and the controls that were at 8 to 12
                        ' follow it. Any exception from the insertion goes to the Catch below,
                        ' which logs it and leaves the menu unbuilt.
                        cbpMainMenu = CType(cbrMainMenu.Controls.Add(MsoControlType.msoControlPopup, , , cbrMainMenu.Controls.Count - 4), CommandBarPopup)
                        If cbpMainMenu Is Nothing Then
                            Xout.LogExc("_AddMainMenu: tried to add, but cbpMainMenu null", Nothing)
                            Exit Sub
                        End If
                        ' This caption is the string that both the scan above and
                        ' GetMainMenuCommandbar compare against, so it must stay identical in all
                        ' three places.
                        cbpMainMenu.Caption = "&CodeSMART"
                    End If
                Catch ex As Exception
                    Xout.LogExc("_AddMainMenu: Exception while creating main popup", ex)
                    Exit Sub
                End Try

                ' Every entry below goes into the popup's own command bar, not into the menu bar
                ' itself.
                cbrToolMenu = cbpMainMenu.CommandBar

                ' CodeMAP
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "CodeExplorer", "&CodeMAP", "Switch to the active code window's CodeMAP", EResImage.eciCodeExplorer, True)

                ' Code Flow and Code Jump for Active CodeMap. Default position (_after_ the codemap)
                _cbrs.oCbrCodeFlow.UISetup_AddToMenu(cbrToolMenu)

                ' The first argument after the bar is the command name. HandleCommand receives it
                ' after the add-in prefix is stripped, so each name must match a Case there or be
                ' accepted by a subsystem.
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "DesignerExplorer", "De&signer Explorer", "Open the 'Designer Explorer' window", EResImage.eciDesignerExplorer)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "DefinitionsHighlight", "&Editor View Enhancer", "Open the VS10x Editor View Enhancer about dialog", EResImage.eciNone, True)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "CommentExtender", "Comments E&xtender", "Open the VS10x Comment Extender about dialog", EResImage.eciNone)

                ' AddPopupMenu returns the submenu's CommandBar, and the next five buttons fill
                ' it. The "None" entry maps to HighlightColor.None, which _ApplyCodeMarker treats
                ' as a request to unhighlight.
                Dim cbpCodeMarker As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrToolMenu, "Code Mar&ker", True)

                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpCodeMarker, "CodeMarkerYellow", "&Yellow", "Highlight the current selection with a yellow marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpCodeMarker, "CodeMarkerGreen", "&Green", "Highlight the current selection with a green marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpCodeMarker, "CodeMarkerCyan", "&Cyan", "Highlight the current selection with a cyan marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpCodeMarker, "CodeMarkerMagenta", "&Magenta", "Highlight the current selection with a magenta marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpCodeMarker, "CodeMarkerNone", "&Remove Highlight", "Remove highlight for the current selection", EResImage.eciNone, True)

                ' Same colour set as the Code Marker submenu, but routed to
                ' _ApplyMethodBlockMarker, which works on the method at the caret and needs no
                ' selection.
                Dim cbpMethodBlockMarker As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrToolMenu, "Method &Block Highlighter")

                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMethodBlockMarker, "MethodBlockMarkerYellow", "&Yellow", "Highlight the current method body with a yellow marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMethodBlockMarker, "MethodBlockMarkerGreen", "&Green", "Highlight the current method body with a green marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMethodBlockMarker, "MethodBlockMarkerCyan", "&Cyan", "Highlight the current method body with a cyan marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMethodBlockMarker, "MethodBlockMarkerMagenta", "&Magenta", "Highlight the current method body with a magenta marker")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpMethodBlockMarker, "MethodBlockMarkerNone", "&Remove Highlight", "Remove highlight for the current method body", EResImage.eciNone, True)

                ' Search and Replace
                _cbrs.oCbrExtendedFind.UISetup_AddToMenu(cbrToolMenu)

                ' Bookmarks
                _cbrs.oCbrBookmarks.UISetup_AddToMenu(cbrToolMenu)


                ' outlining
                _cbrs.oCbrOutlining.UISetup_AddToMenu(cbrToolMenu)

                ' Managers (MRU, ECM, Errors, etc)
                _cbrs.oCbrManagers.UISetup_AddToMenu(cbrToolMenu)

                ' Branding/Standards
                _cbrs.oCbrStandards.UISetup_AddToMenu(cbrToolMenu)

                ' Code Builders
                Dim cbpCodeBuilder As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrToolMenu, "Code &Builder Tools", True)

                ' Code builders and advanced code builders share one submenu; the advanced entries
                ' are appended after the basic ones.
                _cbrs.oCbrCodeBuilders.UISetup_AddToMenu(cbpCodeBuilder)

                ' Advanced Code Builders
                _cbrs.oCbrAdvCodeBuilders.UISetup_AddToMenu(cbpCodeBuilder)

                ' Each subsystem adds its own entries at this point in the menu, so their position
                ' depends on where these calls sit in the sequence.
                _cbrs.oCbrCustomCode.UISetup_AddToMenu(cbrToolMenu)
                _cbrs.oCbrMcpBuffers.UISetup_AddToMenu(cbrToolMenu)
                ' Routed by HandleCommand to the Super Copy Paste service's ShowInfo dialog.
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "SuperCopyPaste", "S&uper Copy Paste", "Display information about the 'Super Copy Paste' VS10x extension")

                _cbrs.oCbrErrorHandling.UISetup_AddToMenu(cbrToolMenu)
                _cbrs.oCbrCommentingTools.UISetup_AddToMenu(cbrToolMenu)

                ' Commenting and Tagging
                _cbrs.oCbrXMLComments.UISetup_AddToMenu(cbrToolMenu)

                ' "CodeFormatter" opens the wizard through CodeReformatter_Click. The code
                ' window's "CodeFormatterCW" entry runs the unattended reformat instead.
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "CodeFormatter", "Code Fo&rmatter...", "Open the 'Code Formatter' wizard", EResImage.eciCodeReformatter, True)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "SortProcedures", "S&ort Procedures...", "Sort procedures by name and scope", EResImage.eciProcedureSorter)

                _cbrs.oCbrDesignerTools.UISetup_AddToMenu(cbrToolMenu)

                ' Reviews
                Dim cbpReviews As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrToolMenu, "R&eview and Analysis Tools", True)

                ' The Review submenu's names are handled by the fixed Cases in HandleCommand, each
                ' mapped to its own *_Click method.
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpReviews, "CodeAnalyzer", "&Code Analyzer...", "Perform a Code Analysis", EResImage.eciCodeAnalyzer, True)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpReviews, "DesignerAnalyzer", "&Designer Analyzer...", "Open the Designer Analyzer", EResImage.eciDesignerAnalyzer)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpReviews, "SpellingChecker", "Spelling C&hecker...", "Check Spelling at a Specified Scope", EResImage.eciSpellingChecker, True)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpReviews, "ReviewStrings", "&Strings Review...", "Review Strings at a Specified Scope", EResImage.eciReviewStrings)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpReviews, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Check definition and in-method comments for a Specified Scope", EResImage.eciCodeCommentingConformity)
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpReviews, "Statistics", "Stat&istics...", "Calculate Code Statistics", EResImage.eciCodeStatistics, True)

                ' Windows
                Dim cbpSubMenu As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrToolMenu, "&Windows", True)
                ' One Windows submenu is shared by the close-windows and window-layouts
                ' subsystems, in that order.
                _cbrs.oCbrCloseWindows.UISetup_AddToMenu(cbpSubMenu)

                ' Multiple Layouts
                _cbrs.oCbrWindowLayouts.UISetup_AddToMenu(cbpSubMenu)

                ' rarely used
                Dim cbpOther As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrToolMenu, "Other", True)

                ' Both buttons route to the matching service's ShowInfo in HandleCommand.
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpOther, "InsertDebugNames", "&Insert Debug Names", "Display information about the 'Insert Debug Names' VS10x extension")
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpOther, "SelectionPopup", "&Selection Popup", "Display information about the 'Selection Popup' VS10x extension")

                ' Options
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "ControlPanel", "CodeSMART Control &Panel...", "Open the CodeSMART Control Panel", EResImage.eciOptions, True)

                ' Help
                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbrToolMenu, "OnlineDocumentation", "Online Documentation", "Open the online documentation", EResImage.eciHelp)

            Catch oEx As Exception
                ' Entries added before the failure stay in the menu. The rest of the popup is left
                ' unfilled.
                Globals.Utils.ExceptionMessage("Exception while creating the main menu.", oEx)
            End Try
        End Sub


        ''' <summary>
        ''' Builds a popup bar holding a submenu with one button bound to the "Fake" command. That
        ''' command is the sentinel AddCommands registers first and _IsFakeCommandOK checks for.
        ''' </summary>
        Private Sub _CreateFakeObjects()
            Dim cbrFake As CommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Fake Menu", vsCommandBarType.vsCommandBarTypePopup, True)
            Dim cbpFake As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbrFake, "Fake")

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbpFake, "Fake", "Fake", "")
        End Sub

        ''' <summary>
        ''' Looks up the full command name, the add-in ProgID plus ".Fake". The lookup throws when
        ''' the command is not registered, and the Catch turns that into False.
        ''' </summary>
        Private Function _IsFakeCommandOK() As Boolean
            Try
                Return (CType(g_dteMain.Commands, Commands2).Item(g_addinMain.ProgID & ".Fake", -1) IsNot Nothing)
            Catch
            End Try

            Return False
        End Function

        ''' <summary>
        ''' The setting defaults to 1, so visibility is restored unless the user has stored 0. This
        ''' pairs with Shutdown, which saves the state with the same setting check.
        ''' </summary>
        Public Sub RestoreVisibility()
            If g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1) Then
                _SaveRestoreVisibility(True)
            End If
        End Sub

        ''' <summary>
        ''' With visible True, restores each toolbar's saved visibility and shows the add-in's
        ''' context-menu entries. With False, saves each toolbar's current visibility, then hides
        ''' toolbars and entries. Each toolbar has its own Try, so one missing or failing bar does
        ''' not stop the others.
        ''' </summary>
        Private Sub _SaveRestoreVisibility(ByVal visible As Boolean)
            Dim info As String = String.Empty
            Dim currentCommandBar As CommandBar = Nothing
            Dim toolbarKeyName As String = ""

            ' restore the items in the tools menu
            Try
                ' info is updated before each step so the error message names the step that
                ' failed.
                info = "(CodeSMART Navigation and IDE Tools)"

                currentCommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Navigation and IDE Tools", vsCommandBarType.vsCommandBarTypeToolbar, False)

                If Not currentCommandBar Is Nothing Then
                    ' The key is the bar name without spaces plus "Visible"; for example, "My Code
                    ' Tools" gives "MyCodeToolsVisible" under Settings\Toolbars.
                    toolbarKeyName = _GetToolbarKeyName(currentCommandBar) & "Visible"

                    Try
                        If visible Then
                            ' Only enabled bars are shown or hidden. A disabled bar's visibility
                            ' is still recorded when saving.
                            If currentCommandBar.Enabled Then
                                ' A missing value defaults to 1, so a bar with no saved state is
                                ' shown.
                                currentCommandBar.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", toolbarKeyName, 1)
                            End If
                        Else
                            ' The current state is stored as 1 or 0 before the bar is hidden, so
                            ' the next restore brings back what the user had before shutdown.
                            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", toolbarKeyName, IIf(currentCommandBar.Visible, 1, 0))
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = False
                            End If
                        End If

                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Could not set toolbar visibility for: 'CodeSMART Navigation and IDE Tools'. bShow: " & CStr(visible), exc)
                    End Try
                Else
                    Xout.LogInf("_SaveRestoreVisibility: toolbar1 is nothing")
                End If
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception (2) while restoring CodeSMART commandbars visibility " & info & ".", ex)
            End Try

            ' Same save-or-restore pattern for the second toolbar. The numbers (3), (4) and (5) in
            ' these messages identify which block failed.
            Try
                info = "(CodeSMART Managers and Review Tools)"

                currentCommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Managers and Review Tools", vsCommandBarType.vsCommandBarTypeToolbar, False)

                If Not currentCommandBar Is Nothing Then
                    toolbarKeyName = _GetToolbarKeyName(currentCommandBar) & "Visible"

                    Try
                        If visible Then
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", toolbarKeyName, 1)
                            End If
                        Else
                            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", toolbarKeyName, IIf(currentCommandBar.Visible, 1, 0))
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = False
                            End If
                        End If

                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Could not set toolbar visibility for: 'CodeSMART Managers and Review Tools'. bShow: " & CStr(visible), exc)
                    End Try
                Else
                    Xout.LogInf("_SaveRestoreVisibility: toolbar2 is nothing")
                End If
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception (3) while restoring CodeSMART commandbars visibility " & info & ".", ex)
            End Try

            Try
                info = "(CodeSMART Designer Edit Tools)"

                currentCommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Designer Edit Tools", vsCommandBarType.vsCommandBarTypeToolbar, False)

                If Not currentCommandBar Is Nothing Then
                    toolbarKeyName = _GetToolbarKeyName(currentCommandBar) & "Visible"

                    Try
                        If visible Then
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", toolbarKeyName, 1)
                            End If
                        Else
                            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", toolbarKeyName, IIf(currentCommandBar.Visible, 1, 0))
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = False
                            End If
                        End If

                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Could not set toolbar visibility for: 'CodeSMART Designer Edit Tools'. bShow: " & CStr(visible), exc)
                    End Try
                Else
                    Xout.LogInf("_SaveRestoreVisibility: toolbar3 is nothing")
                End If
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception (4) while restoring CodeSMART commandbars visibility " & info & ".", ex)
            End Try

            Try
                info = "(CodeSMART Code Edit Tools)"

                currentCommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Code Edit Tools", vsCommandBarType.vsCommandBarTypeToolbar, False)

                If Not currentCommandBar Is Nothing Then
                    toolbarKeyName = _GetToolbarKeyName(currentCommandBar) & "Visible"

                    Try
                        If visible Then
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", toolbarKeyName, 1)
                            End If
                        Else
                            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", toolbarKeyName, IIf(currentCommandBar.Visible, 1, 0))
                            If currentCommandBar.Enabled Then
                                currentCommandBar.Visible = False
                            End If
                        End If

                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Could not set toolbar visibility for: 'CodeSMART Code Edit Tools'. bShow: " & CStr(visible), exc)
                    End Try
                Else
                    Xout.LogInf("_SaveRestoreVisibility: toolbar4 is nothing")
                End If
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception (5) while restoring CodeSMART commandbars visibility " & info & ".", ex)
            End Try

            Try
                info = "(Code Window menu entries)"

                ' Only controls in the "Code Window" context menu for which
                ' GetCommandNameFromControl yields a non-empty name are changed; all other entries
                ' keep their visibility. The loop stops at the first control that throws, and the
                ' message names its caption.
                For Each myCommandBarControl As CommandBarControl In CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("Code Window").Controls
                    info = "(Code Window menu entries - " & myCommandBarControl.Caption & ")"
                    If CommandbarGlobals.GetCommandNameFromControl(g_dteMain, g_addinMain, myCommandBarControl).Length > 0 Then
                        myCommandBarControl.Visible = visible
                    End If
                Next
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception (6) while restoring CodeSMART commandbars visibility " & info & ".", ex)
            End Try

            Try
                info = "(Designer menu entries)"

                ' "Selection" is the designer context menu that _AddDesignerCommandbars extends,
                ' handled with the same rule as the code window menu above.
                For Each myCommandBarControl As CommandBarControl In CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("Selection").Controls
                    info = "(Designer menu entries - " & myCommandBarControl.Caption & ")"
                    If CommandbarGlobals.GetCommandNameFromControl(g_dteMain, g_addinMain, myCommandBarControl).Length > 0 Then
                        myCommandBarControl.Visible = visible
                    End If
                Next
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception (7) while restoring CodeSMART commandbars visibility " & info & ".", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Visibility must be saved before DeleteAllFromUI removes the bars, because saving reads
        ''' each bar's current Visible value.
        ''' </summary>
        Public Sub Shutdown()
            If g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1) Then
                _SaveRestoreVisibility(False)
            End If

            CommandBarObjectsHolder.DeleteAllFromUI()
        End Sub

        ''' <summary>
        ''' Empty or missing selection: shows the marker service's info dialog instead of
        ''' highlighting. With a selection: HighlightColor.None removes highlighting, and any other
        ''' colour applies it. Nothing happens when the service is unavailable.
        ''' </summary>
        Private Sub _ApplyCodeMarker(color As HighlightColor)
            Try
                Dim oCodeMarkerService As ICodeMarker = _GetService(Of SID_CodeMarker, ICodeMarker)()
                If Not oCodeMarkerService Is Nothing Then
                    Dim sel As TextSelection = Nothing
                    Try
                        ' Throws when there is no active document or it is not a text document,
                        ' for example a designer. The Catch leaves sel Nothing, which leads to the
                        ' info dialog below.
                        sel = CType(g_dteMain.ActiveDocument.Object("TextDocument"), TextDocument).Selection
                    Catch
                    End Try


                    ' The service methods take the view returned by DteAdapter.ActiveTextView, so
                    ' the native IVsTextView from the active window is wrapped first.
                    Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()

                    Dim adapter As DteAdapter = Nothing

                    If Not vstv Is Nothing Then
                        adapter = New DteAdapter(vstv)
                    End If

                    ' For example, CodeMarkerYellow with only a caret and no selection shows the
                    ' info dialog; nothing is highlighted.
                    If sel Is Nothing OrElse sel.IsEmpty Then
                        If Not adapter Is Nothing Then
                            oCodeMarkerService.ShowInfo(adapter.ActiveTextView())
                        End If

                    Else
                        ' This check also covers adapter, which is only created when vstv exists.
                        If Not vstv Is Nothing Then
                            If color = HighlightColor.None Then
                                oCodeMarkerService.UnhighlightSelection(adapter.ActiveTextView())
                            Else
                                oCodeMarkerService.HighlightSelection(adapter.ActiveTextView(), color)

                            End If
                        End If
                    End If
                End If


            Catch exc As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem._ApplyCodeMarker", exc)
            End Try

        End Sub
        ''' <summary>
        ''' Works on the method at the caret, so no selection check is needed. None removes the
        ''' method highlight, and other colours apply it. Nothing happens when the service or the
        ''' text view is missing.
        ''' </summary>
        Private Sub _ApplyMethodBlockMarker(color As HighlightColor)
            Try
                Dim oMethodBlockMarkerService As IMethodBlockHighlight = _GetService(Of SID_MethodBlockHighlight, IMethodBlockHighlight)()
                If Not oMethodBlockMarkerService Is Nothing Then
                    Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                    If Not vstv Is Nothing Then
                        Dim adapter As New DteAdapter(vstv)
                        If color = HighlightColor.None Then
                            oMethodBlockMarkerService.UnhighlightCurrentMethod(adapter.ActiveTextView())
                        Else
                            oMethodBlockMarkerService.HighlightCurrentMethod(adapter.ActiveTextView(), color)
                        End If
                    End If
                End If
            Catch exc As Exception
                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem._ApplyMethodBlockMarker", exc)
            End Try
        End Sub
        ''' <summary>
        ''' CmdName is the full command name. The ProgID and a dot are cut off by length alone, so a
        ''' name shorter than that prefix makes Substring throw outside any Try. For example, a
        ''' ProgID "X.Connect" turns "X.Connect.Statistics" into "Statistics".
        ''' </summary>
        Public Sub HandleCommand(ByVal CmdName As String)
            Dim strName As String = ""
            strName = CmdName.Substring((g_addinMain.ProgID & ".").Length)
            ' These two commands are handled before the LastApiError check below, so they work
            ' even when that check blocks every other command.
            Select Case strName
                Case "ControlPanel"
                    ControlPanel_Click()
                    Exit Sub
                Case "OnlineDocumentation"
                    OnlineDocumentation_Click()
                    Exit Sub
            End Select

            ' When LastApiError is 0, a warning is shown and no other command is dispatched.
            If g_oAppSettings_HKLM.LastApiError = 0 Then
                Dim oSuppGlobal As New DraraRen.CSuppGlobalClass
                oSuppGlobal.ShowWarning()
                Exit Sub
            End If

            ' The code library and designer explorer get the first chance at every name. When one
            ' returns True the command is done; an exception is reported and dispatch continues
            ' with the fixed cases.
            Try
                If HandleCommand_CodeLibrary(strName) Then
                    Exit Sub
                End If
            Catch exc1 As Exception
                Globals.Utils.ExceptionMessage("Exception 1 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc1)
            End Try

            Try
                If HandleCommand_DesignerExplorer(strName) Then
                    Exit Sub
                End If
            Catch exc2 As Exception
                Globals.Utils.ExceptionMessage("Exception 2 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc2)
            End Try


            Select Case strName
                ' SendFeedback is matched and does nothing, so it never reaches the subsystem
                ' chain.
                Case "SendFeedback"

                Case "CodeExplorer"

                    Try
                        ' The CodeMAP is shown and then focused on the active view. Both calls
                        ' need the view, so nothing happens without an open text view.
                        Dim oCodeMapService As ICodeMap = _GetService(Of SID_CodeMap, ICodeMap)()
                        If Not oCodeMapService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                Dim adapter As New DteAdapter(vstv)
                                oCodeMapService.Show(adapter.ActiveTextView())
                                oCodeMapService.SetFocus(adapter.ActiveTextView())
                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 3 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try

                ' The next Cases only open each service's info dialog; the services do their own
                ' work in the editor.
                Case "DefinitionsHighlight"

                    Try
                        Dim oEditorEnhancerService As IEditorEnhancer = _GetService(Of SID_EditorEnhancer, IEditorEnhancer)()
                        If Not oEditorEnhancerService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                Dim adapter As DteAdapter = New DteAdapter(vstv)
                                oEditorEnhancerService.ShowInfo(adapter.ActiveTextView())
                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 4 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try

                Case "CommentExtender"
                    Try

                        Dim oCommentsExtenderService As IXComments = _GetService(Of SID_XComments, IXComments)()
                        If Not oCommentsExtenderService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                Dim adapter As DteAdapter = New DteAdapter(vstv)
                                oCommentsExtenderService.ShowInfo(adapter.ActiveTextView())
                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 5 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try

                Case "CodeMarkerYellow"
                    _ApplyCodeMarker(HighlightColor.Yellow)
                Case "CodeMarkerGreen"
                    _ApplyCodeMarker(HighlightColor.Green)
                Case "CodeMarkerCyan"
                    _ApplyCodeMarker(HighlightColor.Cyan)
                Case "CodeMarkerMagenta"
                    _ApplyCodeMarker(HighlightColor.Magenta)
                Case "CodeMarkerNone"
                    _ApplyCodeMarker(HighlightColor.None)

                Case "MethodBlockMarkerYellow"
                    _ApplyMethodBlockMarker(HighlightColor.Yellow)
                Case "MethodBlockMarkerGreen"
                    _ApplyMethodBlockMarker(HighlightColor.Green)
                Case "MethodBlockMarkerCyan"
                    _ApplyMethodBlockMarker(HighlightColor.Cyan)
                Case "MethodBlockMarkerMagenta"
                    _ApplyMethodBlockMarker(HighlightColor.Magenta)
                Case "MethodBlockMarkerNone"
                    _ApplyMethodBlockMarker(HighlightColor.None)

                Case "SelectionPopup"
                    Try

                        Dim oSelectionPopupService As ISelectionPopup = _GetService(Of SID_SelectionPopup, ISelectionPopup)()
                        If Not oSelectionPopupService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                Dim adapter As DteAdapter = New DteAdapter(vstv)
                                oSelectionPopupService.ShowInfo(adapter.ActiveTextView())
                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 6 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try
                Case "InsertDebugNames"
                    Try

                        Dim oInsertDebugNamesService As IInsertDebugNames = _GetService(Of SID_InsertDebugNames, IInsertDebugNames)()
                        If Not oInsertDebugNamesService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                Dim adapter As DteAdapter = New DteAdapter(vstv)
                                oInsertDebugNamesService.ShowInfo(adapter.ActiveTextView())
                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 7 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try

                ' Unlike the other services, the scroll map's ShowInfo receives the native
                ' IVsTextView directly, without a DteAdapter.
                Case "ScrollMap"
                    Try

                        Dim oScrollMapService As IScrollMap = _GetService(Of SID_ScrollMap, IScrollMap)()
                        If Not oScrollMapService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                oScrollMapService.ShowInfo(vstv)

                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 8 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try

                Case "SuperCopyPaste"
                    Try
                        Dim oSuperCopyPasteService As ISuperCopyPaste = _GetService(Of SID_SuperCopyPaste, ISuperCopyPaste)()
                        If Not oSuperCopyPasteService Is Nothing Then
                            Dim vstv As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = EnvDteToVsip.Instance.GetActiveVsTextView()
                            If Not vstv Is Nothing Then
                                Dim adapter As DteAdapter = New DteAdapter(vstv)
                                oSuperCopyPasteService.ShowInfo(adapter.ActiveTextView())
                            End If
                        End If
                    Catch exc As Exception
                        Globals.Utils.ExceptionMessage("Exception 9 caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CommandbarSystem.HandleCommand", exc)
                    End Try

                ' Reached only when HandleCommand_DesignerExplorer above did not take the command.
                Case "DesignerExplorer"
                    If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.ShowWindow()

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


                ' Pane commands show the pane and then call AdjustSizeIfNull with its tool window.
                ' Find and replace has two panes, addressed by 1 and 2.
                Case "FindReplace1Pane"
                    g_oExtFind.ShowResults(1)
                    g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)
                Case "FindReplace2Pane"
                    g_oExtFind.ShowResults(2)
                    g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
                Case "FindReferencesPane"
                    g_oXRefs.ShowResults()
                    g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)
                Case "FindBookmarksPane"
                    g_oBmk.ShowResults()
                    g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)
                Case "SpellingCheckerPane"
                    g_oSpChecker.ShowResults()
                    g_oToolWindows.AdjustSizeIfNull(g_oSpChecker.Window)
                Case "ReviewStringsPane"
                    g_oRevStr.ShowResults()
                    g_oToolWindows.AdjustSizeIfNull(g_oRevStr.Window)
                Case "CodeCommentingAnalyzerPane"
                    g_oXMLAnalyzer.ShowResults()
                    g_oToolWindows.AdjustSizeIfNull(g_oXMLAnalyzer.Window)
                Case "CodeAnalyzerPane"
                    ' The code analyzer pane is shown with False.
                    g_oCodeAnalyzer.ShowResults(False)
                    g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)
                Case "DesignerAnalyzerPane"
                    g_oDesignerAnalyzer.ShowResults()
                    g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)
                ' The order of this chain decides ownership: the first subsystem whose
                ' HandleCommand returns True wins. A name that several subsystems accept only ever
                ' reaches the earliest one.
                Case Else

                    ' Stop as soon as one of the subsystems processes the command.

                    ' METHOD SELECTION
                    If _cbrs.oCbrExtendedFind.HandleCommand(strName) Then Exit Sub

                    ' ORGANIZE MANAGERS
                    If _cbrs.oCbrManagers.HandleCommand(strName) Then Exit Sub

                    ' MANAGE STANDARDS SUBSYSTEM
                    If _cbrs.oCbrStandards.HandleCommand(strName) Then Exit Sub

                    ' BUILD CODE LINES
                    If _cbrs.oCbrCodeBuilders.HandleCommand(strName) Then Exit Sub

                    ' SETBOOKMARKS
                    If _cbrs.oCbrBookmarks.HandleCommand(strName) Then Exit Sub

                    ' TRACE THE CODE
                    If _cbrs.oCbrCodeFlow.HandleCommand(strName) Then Exit Sub

                    ' BUILD ADV CODE LINES
                    If _cbrs.oCbrAdvCodeBuilders.HandleCommand(strName) Then Exit Sub

                    ' CODE LIBRARY
                    If _cbrs.oCbrCustomCode.HandleCommand(strName) Then Exit Sub

                    ' XML COMMENTS
                    If _cbrs.oCbrXMLComments.HandleCommand(strName) Then Exit Sub

                    ' OUTLINING
                    If _cbrs.oCbrOutlining.HandleCommand(strName) Then Exit Sub

                    ' MCP BUFFERS
                    If _cbrs.oCbrMcpBuffers.HandleCommand(strName) Then Exit Sub

                    ' ERROR HANDLING
                    If _cbrs.oCbrErrorHandling.HandleCommand(strName) Then Exit Sub

                    ' DESIGNER TOOLS
                    If _cbrs.oCbrDesignerTools.HandleCommand(strName) Then Exit Sub

                    ' CLOSE WINDOWS
                    If _cbrs.oCbrCloseWindows.HandleCommand(strName) Then Exit Sub

                    ' COMMENTING TOOLS
                    If _cbrs.oCbrCommentingTools.HandleCommand(strName) Then Exit Sub

                    ' Manage Multiple Layouts
                    If _cbrs.oCbrWindowLayouts.HandleCommand(strName) Then Exit Sub

                    ' RESULT PANES
                    HandleCommand_ResultPanes(strName)
            End Select
        End Sub

        ''' <summary>
        ''' Returns False while the code library object is Nothing, so HandleCommand moves on.
        ''' </summary>
        Private Function HandleCommand_CodeLibrary(ByVal CmdName As String) As Boolean
            If Not g_oCodeLibrary Is Nothing Then
                Return g_oCodeLibrary.HandleCommand(CmdName)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same pattern as the code library wrapper: no designer explorer object means False.
        ''' </summary>
        Private Function HandleCommand_DesignerExplorer(ByVal CmdName As String) As Boolean
            If Not g_oDesignerExplorer Is Nothing Then
                Return g_oDesignerExplorer.HandleCommand(CmdName)
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The same ResultPane_* command acts on whichever pane ResultPanes.CurrentPane names. For
        ''' example, ResultPane_Refresh with CurrentPane "SpellingChecker" goes to g_oSpChecker. An
        ''' unknown pane, or a pane whose object is Nothing, returns False.
        ''' </summary>
        Private Function HandleCommand_ResultPanes(ByVal CmdName As String) As Boolean
            Dim strCurrentPane As String = ResultPanes.CurrentPane

            Select Case strCurrentPane
                Case "CodeAnalyzer"
                    If Not g_oCodeAnalyzer Is Nothing Then Return g_oCodeAnalyzer.HandleCommand(CmdName)
                Case "DesignerAnalyzer"
                    If Not g_oDesignerAnalyzer Is Nothing Then Return g_oDesignerAnalyzer.HandleCommand(CmdName)
                Case "ReviewStrings"
                    If Not g_oRevStr Is Nothing Then Return g_oRevStr.HandleCommand(CmdName)
                Case "SpellingChecker"
                    If Not g_oSpChecker Is Nothing Then Return g_oSpChecker.HandleCommand(CmdName)
                Case "CodeCommentingAnalyzer"
                    If Not g_oXMLAnalyzer Is Nothing Then Return g_oXMLAnalyzer.HandleCommand(CmdName)
                Case "FindAndReplace1"
                    If Not g_oExtFind Is Nothing Then
                        ' Open All on a find pane runs with code-window processing paused. The
                        ' Finally restarts it even when HandleCommand throws; it also runs after
                        ' the Return inside the Try.
                        If CmdName = "ResultPane_OpenAll" Then
                            Try
                                CodeWindowProcessings_Stop()
                                Return g_oExtFind.HandleCommand(CmdName, 1)
                            Finally
                                CodeWindowProcessings_Start()
                            End Try
                        Else
                            Return g_oExtFind.HandleCommand(CmdName, 1)
                        End If
                    End If
                ' Same as pane 1, with pane index 2 passed to the extended find object.
                Case "FindAndReplace2"
                    If Not g_oExtFind Is Nothing Then
                        If CmdName = "ResultPane_OpenAll" Then
                            Try
                                CodeWindowProcessings_Stop()
                                Return g_oExtFind.HandleCommand(CmdName, 2)
                            Finally
                                CodeWindowProcessings_Start()
                            End Try
                        Else
                            Return g_oExtFind.HandleCommand(CmdName, 2)
                        End If
                    End If
                Case "FindReferences"
                    If Not g_oXRefs Is Nothing Then Return g_oXRefs.HandleCommand(CmdName)
                Case "FindBookmarks"
                    If Not g_oBmk Is Nothing Then Return g_oBmk.HandleCommand(CmdName)
                Case Else
                    Return False
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Removes spaces from the bar name, then checks the first twelve characters against the
        ''' marker text and trims that many characters from the end when they match. For example,
        ''' "My Code Tools" becomes "MyCodeTools", which does not start with the marker and is
        ''' returned as is.
        ''' </summary>
        Private Function _GetToolbarKeyName(cbx As CommandBar) As String
            Dim tkn As String = ""

            tkn = Replace(cbx.Name, " ", "")
            If Left(tkn, Len("-byCodeSMART")).Equals("-byCodeSMART") _
            Then
                tkn = Microsoft.VisualBasic.Left(tkn, tkn.Length - Len("-byCodeSMART"))
            End If


            Return (tkn)
        End Function

        ''' <summary>
        ''' On Error Resume Next lets a bar that cannot be found leave its variable Nothing while
        ''' the rest continue. Each bar is then docked at the top with a left offset of 0, in the
        ''' order shown.
        ''' </summary>
        Public Sub InitToolbarsPositionAndVisibility()
            On Error Resume Next
            Dim cbs As Microsoft.VisualStudio.CommandBars.CommandBars

            cbs = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)


            Dim cbIDETools As CommandBar = cbs.Item("CodeSMART Navigation and IDE Tools")
            Dim cbCodeEditTools As CommandBar = cbs.Item("CodeSMART Code Edit Tools")
            Dim cbReviewTools As CommandBar = cbs.Item("CodeSMART Managers and Review Tools")
            Dim cbDesignerEditTools As CommandBar = cbs.Item("CodeSMART Designer Edit Tools")


            _InitToolbarPositionAndVisibility(cbDesignerEditTools, 0)
            _InitToolbarPositionAndVisibility(cbReviewTools, 0)
            _InitToolbarPositionAndVisibility(cbCodeEditTools, 0)
            _InitToolbarPositionAndVisibility(cbIDETools, 0)
        End Sub

        ''' <summary>
        ''' Puts a bar on the top dock, row 3, with fixed Top 49 and the given Left, and makes it
        ''' visible. A Nothing bar is skipped.
        ''' </summary>
        Private Sub _InitToolbarPositionAndVisibility(cbX As CommandBar, iLeft As Integer)
            If cbX Is Nothing Then Exit Sub

            cbX.Position = MsoBarPosition.msoBarTop
            cbX.RowIndex = 3
            cbX.Top = 49
            cbX.Left = iLeft
            cbX.Visible = True
        End Sub

        ''' <summary>
        ''' Pattern shared by the *_Click handlers: check for an open project, stop timers, run the
        ''' feature, and restart timers in Finally. The add-in's own exception type is rethrown
        ''' unchanged, and others are reported. Exiting at the project check still runs the Finally.
        ''' </summary>
        Private Sub DesignerAnalyzer_Click()
            Try

                If Not (Globals.Utils.IsProjectOpen(g_dteMain)) Then Exit Sub


                Timers_FullStop()

                g_oDesignerAnalyzer.DoAnalysis(False)

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.DesignerAnalyzer_Click ()", exc)
                Exit Sub
            Finally
                Timers_StartIfNecessary()
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as DesignerAnalyzer_Click, running the code analyzer with False.
        ''' </summary>
        Private Sub CodeAnalysis_Click()
            Try

                If Not (Globals.Utils.IsProjectOpen(g_dteMain)) Then Exit Sub

                Timers_FullStop()

                g_oCodeAnalyzer.PerformAnalysis(False)

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.CodeAnalysis_Click ()", exc)
            Finally
                Timers_StartIfNecessary()
            End Try

        End Sub

        ''' <summary>
        ''' The Static flag keeps its value across calls. A second invocation while a spelling run
        ''' is still active returns at once. The flag is cleared in Finally, including after the
        ''' early exit when no project is open.
        ''' </summary>
        Private Sub CheckSpelling_Click()
            Static m_bUseInternalHandling As Boolean

            If m_bUseInternalHandling Then Exit Sub
            Try
                m_bUseInternalHandling = True

                If Not (Globals.Utils.IsProjectOpen(g_dteMain)) Then Exit Sub

                Timers_FullStop()

                g_oSpChecker.DoSpelling()

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.CheckSpelling_Click ()", exc)

            Finally
                Timers_StartIfNecessary()
                m_bUseInternalHandling = False
            End Try

        End Sub

        ''' <summary>
        ''' The statistics object shows its options through GetOption. Timers are stopped and
        ''' analysis runs only when that returns True, using the scope saved under
        ''' LastStatisticsScope, or "2" when none is stored. The Static flag blocks a second run
        ''' while one is active.
        ''' </summary>
        Private Sub CodeStatistics_Click()
            Static m_bUseInternalHandling As Boolean

            If m_bUseInternalHandling Then Exit Sub
            Try
                m_bUseInternalHandling = True

                If Not (Globals.Utils.IsProjectOpen(g_dteMain)) Then Exit Sub

                Dim oCodeStatistics As AxCsStatsNet10.CStatistics
                oCodeStatistics = New AxCsStatsNet10.CStatistics

                oCodeStatistics.Init(g_dteMain, 0, g_oAppSettings_HKCU)

                If oCodeStatistics.GetOption() Then
                    Timers_FullStop()
                    oCodeStatistics.DoAnalyze(g_oAppSettings_HKCU.GetSetting("CodeAutomation\Statistics", "LastStatisticsScope", "2"), True)
                End If

                oCodeStatistics = Nothing

            Catch exc As SyvoRixException
                Throw
            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeCodeStatistics_Click ()", exc)

            Finally
                Timers_StartIfNecessary()
                m_bUseInternalHandling = False
            End Try

        End Sub


        ''' <summary>
        ''' Needs an open, supported project. The formatter gets the shared database engine when
        ''' DontUsePrivDBEngine is non-zero, and the private engine when it is 0, the default.
        ''' Timers and code-window processing are paused around ReformatCode, and Finally restarts
        ''' both, also after an early exit at the checks.
        ''' </summary>
        Private Sub CodeReformatter_Click()

            Try

                If Not (Globals.Utils.IsProjectOpen(g_dteMain)) Then Exit Sub
                If Not (Globals.Utils.IsSupportedProjectInSolution(g_dteMain)) Then Exit Sub

                Dim oStatus As New DraraRen.CEnvStatusBarClass
                oStatus.Init(g_dteMain)
                oStatus.SetText("Loading the Code Formatter...")

                Dim oFormat As CFormatter
                oFormat = New CFormatter

                If g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0) Then
                    oFormat.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
                Else
                    oFormat.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
                End If

                Timers_FullStop()

                CodeWindowProcessings_Stop()

                oFormat.ReformatCode()
                oFormat = Nothing

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeCodeReformatter_Click ()", exc)
            Finally
                Timers_StartIfNecessary()

                CodeWindowProcessings_Start()

            End Try


        End Sub
        ''' <summary>
        ''' InitHtmlHelp must run before htmlhelp is used to open the topic.
        ''' </summary>
        Private Sub OnlineDocumentation_Click()
            Try
                Dim oSuppGlobal As New DraraRen.CSuppGlobalClass

                oSuppGlobal.InitHtmlHelp()
                oSuppGlobal.htmlhelp.ShowTopic("htm/IntroWhatIs.htm")


            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeOnlineDocumentation_Click ()", exc)
            End Try
        End Sub

        ''' <summary>
        ''' Applies new auto-save and auto-backup settings by stopping each service fully and then
        ''' starting it again only if needed, so a changed interval or switch takes effect at once.
        ''' </summary>
        Private Sub AutoSaveBackup_Click()

            Try
                ' Auto Save
                g_oAutoSave.Configure()

                g_oAutoSave.FullStop()
                g_oAutoSave.StartIfNecessary()

                ' Auto Backup
                g_oAutoBackup.FullStop()
                g_oAutoBackup.StartIfNecessary()

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeAutoSaveBackup_Click ()", exc)
            End Try
        End Sub

        ''' <summary>
        ''' The COptions instance is stored in the WithEvents field so its ShowCAOptions event
        ''' reaches Options_ShowCAOptions while the panel is open. After a True result from
        ''' GetOptions, only the areas the dialog reports as changed are refreshed; auto-text,
        ''' brackets and backup are reloaded every time.
        ''' </summary>
        Private Sub ControlPanel_Click()
            Try
                g_dteMain.StatusBar.Text = "Loading the CodeSMART Control Panel..."

                oOptions = New COptions
                oOptions.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)

                Timers_FullStop()

                ' Stores the current LastApiError value under LastOutputPanePos before the panel
                ' opens.
                g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)

                If oOptions.GetOptions Then

                    If Not g_oFormPropertyTipsHook Is Nothing Then
                        g_oFormPropertyTipsHook.SetData()
                    End If

                    ' Refreshes through the code library when it is loaded, and otherwise asks the
                    ' database server to refresh directly.
                    If oOptions.DatabasesModified() Then
                        If Not g_oCodeLibrary Is Nothing Then
                            g_oCodeLibrary.RefreshContents()
                        Else
                            g_oDbServer.RefreshDatabases()
                        End If
                    End If

                    If oOptions.UpdateModeChanged() Then
                        g_oOfflineUpdate.StartIfNecessary()
                    End If

                    If oOptions.HighlightModeChanged() Then
                        RefreshHighlightingSettings()
                    End If

                    ' The code engine is told about the change before the name-marker display
                    ' settings are refreshed.
                    If oOptions.NameMarkerSettingsChanged() Then
                        g_oCodeEngine.OptionsChanged()
                        If oOptions.NameMarkerSettingsChanged() Then RefreshNameMarkerSettings()
                    End If

                    If oOptions.ColorExtFindChanged Then
                        RefreshColorSettingForExtendedFind()
                    End If

                    If oOptions.DesignerExplorerSettingsChanged Then
                        RefreshDesignerExplorer()
                    End If


                    ' Reloaded after every confirmed panel, whatever changed.
                    g_oAutoText.LoadAutoTextKeys()
                    g_oAutoBrackets.LoadOptions()

                    g_oAutoBackup.FullStop()
                    g_oAutoBackup.StartIfNecessary()


                    ' The options may change which commands count as obsolete, so the same four
                    ' subsystems as in Initialize re-evaluate the main menu.
                    Dim cbrMainMenu As CommandBar = GetMainMenuCommandbar()

                    _cbrs.oCbrDesignerTools.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMainMenu)
                    _cbrs.oCbrWindowLayouts.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMainMenu)
                    _cbrs.oCbrStandards.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMainMenu)
                    _cbrs.oCbrErrorHandling.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbrMainMenu)
                End If

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeControlPanel_Click ()", exc)
            Finally
                Timers_StartIfNecessary()
            End Try
        End Sub

        ''' <summary>
        ''' The checks run before anything is paused, so an early exit leaves timers and processing
        ''' untouched. The inner Finally restarts them after the sort, and the inner Catch passes
        ''' any error to the outer handlers. The engine choice follows the same DontUsePrivDBEngine
        ''' rule as the formatter.
        ''' </summary>
        Private Sub SortProcedures_Click()

            Try
                If Not (Globals.Utils.IsProjectOpen(g_dteMain)) Then Exit Sub
                If Not (Globals.Utils.IsSupportedProjectInSolution(g_dteMain)) Then Exit Sub

                Try
                    Timers_FullStop()

                    CodeWindowProcessings_Stop()

                    Dim oSortProcedures As CSortProcedures

                    If g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0) Then
                        oSortProcedures = New CSortProcedures(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine, g_oCodeEngine)
                    Else
                        oSortProcedures = New CSortProcedures(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine, g_oCodeEngine)
                    End If


                    oSortProcedures.GetOptions()
                    oSortProcedures = Nothing

                Catch exc As Exception
                    Throw exc

                Finally
                    Timers_StartIfNecessary()

                    CodeWindowProcessings_Start()

                End Try

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeSortProcedures_Click ()", exc)
            End Try
        End Sub

        ''' <summary>
        ''' SID_T is the service's identity type and IT the interface it is cast to, as in
        ''' _GetService(Of SID_CodeMap, ICodeMap). The DTE is wrapped as a managed service provider.
        ''' Returns Nothing, with a log line, when any step yields Nothing or throws, including a
        ''' cast to IT that fails; callers check for Nothing.
        ''' </summary>
        Private Function _GetService(Of SID_T, IT)() As IT
            Dim rg As IT = Nothing

            Try
                Dim oSp As IServiceProvider = Nothing
                Dim oOSp As Microsoft.VisualStudio.OLE.Interop.IServiceProvider = Nothing

                oOSp = CType(g_dteMain, Microsoft.VisualStudio.OLE.Interop.IServiceProvider)
                If Not oOSp Is Nothing Then
                    oSp = New Microsoft.VisualStudio.Shell.ServiceProvider(oOSp)
                    If Not oSp Is Nothing Then
                        rg = CType(oSp.GetService(GetType(SID_T)), IT)
                        If rg Is Nothing Then
                            Xout.LogInf("_GetService: cache is still null...")
                        End If
                    Else
                        Xout.LogInf("_GetService: sp is null")
                    End If
                Else
                    Xout.LogInf("_GetService: osp is null")
                End If

            Catch ex As Exception
                Xout.LogInf("_GetService: EXCEPTION1 - " & ex.Message)
            End Try

            Return rg
        End Function


        ''' <summary>
        ''' The Static flag blocks a second browse while one is running. This handler does not check
        ''' for an open project.
        ''' </summary>
        Private Sub ReviewStrings_Click()
            Static m_bCancel As Boolean

            If m_bCancel Then Exit Sub
            Try
                m_bCancel = True

                Timers_FullStop()

                g_oRevStr.BrowseStringConsts()

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.ReviewStrings_Click ()", exc)

            Finally
                Timers_StartIfNecessary()
                m_bCancel = False
            End Try

        End Sub

        ''' <summary>
        ''' Same single-run guard as ReviewStrings_Click, around showing the XML preview.
        ''' </summary>
        Private Sub PreviewXML_Click()
            Static m_bCancelPreview As Boolean

            If m_bCancelPreview Then Exit Sub
            Try

                m_bCancelPreview = True

                Timers_FullStop()

                g_oPreviewXML.ShowResults()

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.PreviewXML_Click ()", exc)

            Finally
                Timers_StartIfNecessary()
                m_bCancelPreview = False
            End Try

        End Sub

        ''' <summary>
        ''' Same single-run guard, around the code commenting analyzer's Find.
        ''' </summary>
        Private Sub XMLAnalyzer_Click()
            Static m_bCancelAnalyze As Boolean

            If m_bCancelAnalyze Then Exit Sub
            Try
                m_bCancelAnalyze = True

                Timers_FullStop()

                g_oXMLAnalyzer.Find()

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.XMLAnalyzer_Click", exc)

            Finally
                Timers_StartIfNecessary()
                m_bCancelAnalyze = False
            End Try

        End Sub


        ''' <summary>
        ''' Reformats without the wizard and without project checks or timer stops. Only code-window
        ''' processing is paused, restarted by the inner Finally even if the reformat throws.
        ''' </summary>
        Private Sub ReformatCode_CW_Click()

            Try


                Dim oFormat As CFormatter
                oFormat = New CFormatter

                If g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0) Then
                    oFormat.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
                Else
                    oFormat.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
                End If

                Try
                    CodeWindowProcessings_Stop()
                    oFormat.ReformatCodeUnattended()

                Finally
                    CodeWindowProcessings_Start()
                End Try

                oFormat = Nothing

            Catch exc As SyvoRixException
                Throw

            Catch exc As Exception

                Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.MainCommandbar.cbeCodeReformatter_Click (System.Object, System.Boolean, System.Boolean)", exc)
            End Try


        End Sub

        ''' <summary>
        ''' Raised by the COptions instance held in oOptions, so it fires only while
        ''' ControlPanel_Click's dialog is the current instance.
        ''' </summary>
        Private Sub Options_ShowCAOptions() Handles oOptions.ShowCAOptions
            g_oCodeAnalyzer.ShowOptionDialog()
        End Sub

        ''' <summary>
        ''' Replaced on every ControlPanel_Click; event handling follows whichever instance is
        ''' stored here.
        ''' </summary>
        Private WithEvents oOptions As COptions

        ''' <summary>
        ''' Set in Initialize and kept for the object's lifetime.
        ''' </summary>
        Private oSelectionPopupHandler As SelectionPopupHandler

        ''' <summary>
        ''' Registers every command name once. When the Fake sentinel already exists, the whole
        ''' block is skipped. Because Fake is registered first, a failure later in the block leaves
        ''' the sentinel in place, the empty Catch hides the error, and later calls skip the block
        ''' too.
        ''' </summary>
        Public Sub AddCommands()

            If Not _IsFakeCommandOK() Then
                Try
                    ' Must stay the first registration, since its existence is what
                    ' _IsFakeCommandOK tests.
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "Fake", "fake", "", , "")

                    ' CodeMAP
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeExplorer", "&Code Map", "Open the 'Code Map' side pane", EResImage.eciCodeExplorer, "Ctrl+Q")

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "DefinitionsHighlight", "&Editor View Enhancer", "Open the 'Editor View Enhancer' about dialog", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CommentExtender", "&Comment Extender", "Open the 'Comment Extender' about dialog", EResImage.eciNone)

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeMarkerYellow", "&Yellow", "Highlight the current selection using a yellow marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeMarkerGreen", "&Green", "Highlight the current selection using a green marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeMarkerCyan", "&Cyan", "Highlight the current selection using a cyan marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeMarkerMagenta", "&Magenta", "Highlight the current selection using a magenta marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeMarkerNone", "&Remove Highlight", "Remove highlight for the current selection", EResImage.eciNone)

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "MethodBlockMarkerYellow", "&Yellow", "Highlight the current method body using a yellow marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "MethodBlockMarkerGreen", "&Green", "Highlight the current method body using a green marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "MethodBlockMarkerCyan", "&Cyan", "Highlight the current method body using a cyan marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "MethodBlockMarkerMagenta", "&Magenta", "Highlight the current method body using a magenta marker", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "MethodBlockMarkerNone", "&Remove Highlight", "Remove highlight for the current method body", EResImage.eciNone)


                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "SelectionPopup", "S&election Popup", "Displays information about the 'Selection Popup' VS10x Extension", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "InsertDebugNames", "&Insert Debug Names", "Displays information about the 'Insert Debug Names' VS10x Extension", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ScrollMap", "S&croll Map", "Displays information about the 'Scroll Map' VS10x Extension", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "SuperCopyPaste", "S&uper Copy Paste", "Displays information about the 'Super Copy Paste' VS10x Extension", EResImage.eciNone)

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "DesignerExplorer", "De&signer Explorer", "Open the 'Designer Explorer' window", EResImage.eciDesignerExplorer)

                    ' Commands for Code Flow
                    _cbrs.oCbrCodeFlow.UISetup_AddCommands()

                    ' Commands for Bookmarks
                    _cbrs.oCbrBookmarks.UISetup_AddCommands()

                    ' Commands for Outlining
                    _cbrs.oCbrOutlining.UISetup_AddCommands()

                    ' Commands for Extended Find
                    _cbrs.oCbrExtendedFind.UISetup_AddCommands()

                    ' Commands for Managers
                    _cbrs.oCbrManagers.UISetup_AddCommands()

                    ' Commands for Standards
                    _cbrs.oCbrStandards.UISetup_AddCommands()

                    ' Commands for Code Builders
                    _cbrs.oCbrCodeBuilders.UISetup_AddCommands()

                    ' Commands for Advanced Code Builders
                    _cbrs.oCbrAdvCodeBuilders.UISetup_AddCommands()

                    ' Commands for the Code Library
                    _cbrs.oCbrCustomCode.UISetup_AddCommands()

                    ' Commands for the Multi Clipboards
                    _cbrs.oCbrMcpBuffers.UISetup_AddCommands()

                    ' Commands for the Error Handling subsystem
                    _cbrs.oCbrErrorHandling.UISetup_AddCommands()

                    ' Commands for Commenting Tools
                    _cbrs.oCbrCommentingTools.UISetup_AddCommands()

                    ' Commands for XML
                    _cbrs.oCbrXMLComments.UISetup_AddCommands()

                    ' Code Formatter
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeFormatter", "Code Fo&rmatter...", "Open the 'Code Formatter' wizard", EResImage.eciCodeReformatter, "")

                    ' The name used by the code window context menu button. HandleCommand sends it
                    ' to ReformatCode_CW_Click.
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeFormatterCW", "&Reformat Code", "Reformat the current method or document", EResImage.eciCodeReformatter, "")

                    ' Commands for SortProcedures
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "SortProcedures", "S&ort Procedures...", "Sort procedures by name and scope", EResImage.eciProcedureSorter, "")

                    ' Commands for Designer Tools
                    _cbrs.oCbrDesignerTools.UISetup_AddCommands()

                    ' commands for reviews
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeAnalyzer", "&Code Analyzer...", "Perform a code analysis", EResImage.eciCodeAnalyzer)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "DesignerAnalyzer", "&Designer Analyzer...", "Perform a designer analysis", EResImage.eciDesignerAnalyzer)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "SpellingChecker", "Spelling C&hecker...", "Check spelling at a specified scope", EResImage.eciSpellingChecker)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ReviewStrings", "Strings &Review...", "Review strings at a specified scope", EResImage.eciReviewStrings)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Check definition and in-method comments at a specified scope", EResImage.eciCodeCommentingConformity)

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "Statistics", "Stat&istics...", "Calculate code statistics", EResImage.eciCodeStatistics)

                    ' Commands for Window Managers
                    _cbrs.oCbrCloseWindows.UISetup_AddCommands()

                    ' commands for Multiple Layout
                    _cbrs.oCbrWindowLayouts.UISetup_AddCommands()

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ControlPanel", "CodeSMART Control &Panel...", "Open the CodeSMART Control Panel", EResImage.eciOptions)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "OnlineDocumentation", "Online Documentation", "Open the online documentation", EResImage.eciHelp)

                    ' Result Panes
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeAnalyzerPane", "&Code Analyzer Results", "Show or set focus to the 'Code Analyzer' result pane", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "DesignerAnalyzerPane", "&Designer Analyzer Results", "Show or set focus to the 'Designer Analyzer' result pane", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "SpellingCheckerPane", "&Spelling Checker Results", "Show or set focus to the 'Spelling Checker' result pane", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ReviewStringsPane", "Strings Re&view Results", "Show or set focus to the 'Strings Review' result pane", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "CodeCommentingAnalyzerPane", "Co&de Commenting Analyzer Results", "Show or set focus to the 'Code Commenting Analyzer' result pane", EResImage.eciNone)

                    ' Code Library
                    Dim oCodeLibrary As New CodeLibrary(g_dteMain, g_addinMain)
                    oCodeLibrary.UISetup_AddCommands()
                    oCodeLibrary.Shutdown()


                    Dim oDesignerExplorer As New SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain)
                    oDesignerExplorer.UISetup_AddCommands()


                    ' Result pane command names have to be commands, so that users can customize their shortcuts

                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_BrowseInCode", "Bro&wse In Code", "Browse In Code", EResImage.eciNone)
                    ' These names reach HandleCommand_ResultPanes, which sends them to whichever
                    ' pane is current.
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_OpenAll", "&Open All", "Open All", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_LoadFile", "&Load From File", "Load From File", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_SaveFile", "Save &To File...", "Save To File...", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_Refresh", "&Refresh", "Refresh", EResImage.eciRefresh)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_Clear", "&Clear Results", "Clear Results", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_Print", "&Print Preview", "Print Preview", EResImage.eciPrint)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_GroupByField", "&Group By This Field", "Group By This Field", EResImage.eciGroupByThisField)
                    ' The name is kept as it stands. The result pane button for it must use the
                    ' identical string, or its click maps to no command.
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_GrouByBox", "Group &By Box", "Group By Box", EResImage.eciGroupByBox)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_ShowFields", "Show &Fields...", "Show Fields...", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_GroupBy", "Gr&oup By...", "Group By...", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_SortBy", "Sor&t By...", "Sort By...", EResImage.eciNone)
                    CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, "ResultPane_Hide", "&Hide", "Hide", EResImage.eciNone)

                Catch

                End Try
            End If

        End Sub
        ''' <summary>
        ''' Fills the popup used as the result panes' context menu. If the bar cannot be obtained
        ''' nothing is added. The first group reuses the main command names, so for example
        ''' "CodeAnalyzer" here runs the same CodeAnalysis_Click as the menu entry.
        ''' </summary>
        Private Sub _AddResultPanesCommandbars()
            Dim cbR As CommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Result Pane Menu", vsCommandBarType.vsCommandBarTypePopup, True)
            If cbR Is Nothing Then Exit Sub

            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "FindAndReplace1", "&New Find and Replace... (pane 1)", "New Find and Replace...", EResImage.eciExtendedFind1, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "FindAndReplace2", "New Fi&nd and Replace... (pane 2)", "New Find and Replace...", EResImage.eciExtendedFind2, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "FindBookmarks", "&New Bookmarks Search...", "New Bookmarks Search...", EResImage.eciFindBookmarks, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "CodeAnalyzer", "&New Code Analysis...", "New Code Analysis...", EResImage.eciCodeAnalyzer, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "DesignerAnalyzer", "&New Designer Analysis...", "New Designer Analysis...", EResImage.eciDesignerAnalyzer, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "SpellingChecker", "&New Spelling Check...", "New Spelling Check...", EResImage.eciSpellingChecker, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ReviewStrings", "&New Strings Review...", "New Strings Review...", EResImage.eciReviewStrings, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "CodeCommentingAnalyzer", "&New Code Commenting Analysis...", "New Code Commenting Analysis...", EResImage.eciCodeCommentingConformity, True)

            ' The ResultPane_* buttons act on the current pane through HandleCommand_ResultPanes.
            ' Omitted image arguments take AddButton's default.
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_BrowseInCode", "Bro&wse In Code", "Browse In Code", , False)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_OpenAll", "&Open All", "Open All", , True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_LoadFile", "&Load From File...", "Load From File...")
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_SaveFile", "Save &To File...", "Save To File...")
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_Refresh", "&Refresh", "Refresh", EResImage.eciRefresh, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_Clear", "&Clear Results", "Clear Results")
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_Print", "&Print Preview", "Print Preview", EResImage.eciPrint, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_GroupByField", "&Group By This Field", "Group By This Field", EResImage.eciGroupByThisField, True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_GrouByBox", "Group &By Box", "Group By Box", EResImage.eciGroupByBox)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_ShowFields", "Show &Fields...", "Show Fields...", , True)
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_GroupBy", "Gr&oup By...", "Group By...")
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_SortBy", "Sor&t By...", "Sort By...")
            CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbR, "ResultPane_Hide", "&Hide", "Hide", , True)

        End Sub

        ''' <summary>
        ''' Uses the same pattern as AddCommands: a temporary CodeLibrary adds its bars and is shut
        ''' down, and a DesignerExplorer adds its own. This builder has no Try of its own.
        ''' </summary>
        Private Sub _AddSpecificCommandbars()
            ' Code Library
            Dim oCodeLibrary As New CodeLibrary(g_dteMain, g_addinMain)
            oCodeLibrary.UISetup_AddCommandbars()
            oCodeLibrary.Shutdown()
            Dim oDesignerExplorer As New SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain)
            oDesignerExplorer.UISetup_AddCommandbars()
        End Sub
        ''' <summary>
        ''' Removes entries from earlier runs, both inside a separate popup and placed directly in
        ''' the context menu, then adds fresh ones. Deletion runs from the last index to the first:
        ''' removing item 3 of 5 shifts items 4 and 5 down, and they have already been visited.
        ''' </summary>
        Private Sub _AddCodeWindowCommandbars()
            Try

                Dim cbx As Microsoft.VisualStudio.CommandBars.CommandBar = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).Item("Code Window")

                Dim cbr As CommandBar = Nothing
                Dim cbc As CommandBarControl = Nothing

                ' Remove the CodeSMART entries left in the "Code Window" menu by previous runs
                Try
                    Try
                        Dim cbCtlEx As CommandBarControl = Nothing
                        cbCtlEx = Nothing
                        ' When the menu has no popup with this caption, the lookup throws and the
                        ' Catch leaves cbr Nothing, so only the direct entries are cleaned.
                        cbCtlEx = cbx.Controls.Item("&CodeSMART")
                        If Not cbCtlEx Is Nothing Then
                            cbr = CType(cbCtlEx, CommandBarPopup).CommandBar
                        End If

                    Catch
                    End Try

                    If Not cbr Is Nothing Then

                        For i As Int32 = cbr.Controls.Count To 1 Step -1
                            cbc = cbr.Controls.Item(i)
                            If CommandbarGlobals.GetCommandNameFromControl(g_dteMain, g_addinMain, cbc).Length > 0 Then
                                Try
                                    cbc.Delete()
                                Catch
                                End Try
                            End If
                        Next

                        Try
                            ' The emptied popup itself is deleted too, so the choice below between
                            ' a submenu and direct entries can change between runs.
                            cbr.Delete()
                        Catch
                        End Try
                    End If

                    'Removing the popup menu from the codewindow menu
                    For i As Int32 = cbx.Controls.Count To 1 Step -1
                        ' Only controls that resolve to a command name are deleted; the IDE's own
                        ' entries stay.
                        cbc = cbx.Controls.Item(i)
                        If CommandbarGlobals.GetCommandNameFromControl(g_dteMain, g_addinMain, cbc).Length > 0 Then
                            Try
                                cbc.Delete()
                            Catch
                            End Try
                        End If
                    Next
                Catch
                End Try

                cbr = Nothing
                ' With the default 0, entries go straight into the context menu; a non-zero value
                ' puts them in a submenu. The cleanup above handles both layouts.
                If g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "SeparateCodeWindowPopup", 0) Then
                    cbr = CommandbarGlobals.AddPopupMenu(g_dteMain, cbx, "&CodeSMART", True)
                Else
                    cbr = cbx
                End If

                ' Add the buttons
                ' Methods
                _cbrs.oCbrExtendedFind.UISetup_AddToCodeWindowMenu(cbr, Nothing)

                ' Code Flow (jump to CodeMAP)
                _cbrs.oCbrCodeFlow.UISetup_AddToCodeWindowMenu(cbr, Nothing)

                _cbrs.oCbrCodeBuilders.UISetup_AddToCodeWindowMenu(cbr, Nothing)

                CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbr, "CodeFormatterCW", "&Reformat Code", "Reformats the current method or document", EResImage.eciCodeReformatter, True)

            Catch exc As Exception
                Globals.Utils.ExceptionMessage("Exception while creating the code window commandbar buttons.", exc)
            End Try
        End Sub
        ''' <summary>
        ''' Several command bars can be named "Selection". The first one that contains a "Bring to
        ''' Front" control gets the designer entries, and the loop stops there. A bar without that
        ''' control makes Item throw, which leaves cbc Nothing and moves on.
        ''' </summary>
        Private Sub _AddDesignerCommandbars()
            Try
                Dim cbs As Microsoft.VisualStudio.CommandBars.CommandBars
                Dim cbx As Microsoft.VisualStudio.CommandBars.CommandBar
                Dim cbc As Microsoft.VisualStudio.CommandBars.CommandBarControl

                cbs = CType(g_dteMain.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                For Each cbx In cbs
                    If cbx.Name = "Selection" Then
                        cbc = Nothing
                        Try
                            cbc = cbx.Controls.Item("Bring to Front")
                        Catch ex As Exception
                        End Try

                        If Not cbc Is Nothing Then
                            _cbrs.oCbrDesignerTools.UISetup_AddToDesignerMenu(cbx)
                            Exit For
                        End If
                    End If
                Next

            Catch exc As Exception
                Globals.Utils.ExceptionMessage("Exception while creating the designer window commandbar buttons.", exc)
            End Try

        End Sub
        ''' <summary>
        ''' Obtains the four toolbars and fills each one that is not Nothing, then docks them all.
        ''' _SetToolbarPosAndVisibility skips Nothing, so a missing toolbar does not stop the
        ''' others.
        ''' </summary>
        Private Sub _AddToolbars()
            Try
                Dim cbIDETools As CommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Navigation and IDE Tools", vsCommandBarType.vsCommandBarTypeToolbar, True)
                Dim cbCodeEditTools As CommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Code Edit Tools", vsCommandBarType.vsCommandBarTypeToolbar, True)
                Dim cbManagersAndReviewTools As CommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Managers and Review Tools", vsCommandBarType.vsCommandBarTypeToolbar, True)
                Dim cbDesignerEditTools As CommandBar = CommandbarGlobals.GetCommandbar(g_dteMain, "CodeSMART Designer Edit Tools", vsCommandBarType.vsCommandBarTypeToolbar, True)

                If Not cbIDETools Is Nothing Then
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbIDETools, "CodeExplorer", "&Code Map", "Open the 'Code Map' side pane", EResImage.eciCodeExplorer, False, MsoButtonStyle.msoButtonIcon)
                    _cbrs.oCbrCodeFlow.UISetup_AddToToolbar(cbIDETools)

                    ' Add the 'Designer Explorer' button to the Tools toolbar
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbIDETools, "DesignerExplorer", "&Designer Explorer", "Open the 'Designer Explorer' window", EResImage.eciDesignerExplorer, False, MsoButtonStyle.msoButtonIcon)

                    _cbrs.oCbrExtendedFind.UISetup_AddToToolbar(cbIDETools)
                    _cbrs.oCbrOutlining.UISetup_AddToToolbar(cbIDETools)
                    _cbrs.oCbrCloseWindows.UISetup_AddToToolbar(cbIDETools)
                End If


                If Not cbCodeEditTools Is Nothing Then
                    _cbrs.oCbrCodeBuilders.UISetup_AddToToolbar(cbCodeEditTools)
                    _cbrs.oCbrAdvCodeBuilders.UISetup_AddToToolbar(cbCodeEditTools)

                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbCodeEditTools, "CodeFormatter", "Code Fo&rmatter...", "Open the 'Code Formatter' wizard", EResImage.eciCodeReformatter, True, MsoButtonStyle.msoButtonIcon)
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbCodeEditTools, "SortProcedures", "S&ort Procedures...", "Open the 'Sort Procedures' wizard", EResImage.eciProcedureSorter, False, MsoButtonStyle.msoButtonIcon)

                    _cbrs.oCbrErrorHandling.UISetup_AddToToolbar(cbCodeEditTools)

                    ' Comments Toolbar
                    Dim cbCommenting As CommandBar = _
                    CommandbarGlobals.AddPopupMenu(g_dteMain, cbCodeEditTools, "Comment", True)

                    ' Create the dropdown button "Standard Comments"
                    _cbrs.oCbrXMLComments.UISetup_AddToToolbar(cbCommenting)

                    ' Commenting Tools
                    ' Add the dropdown button "Commenting Tools"
                    _cbrs.oCbrCommentingTools.UISetup_AddToToolbar(cbCommenting)
                End If

                If Not cbManagersAndReviewTools Is Nothing Then
                    _cbrs.oCbrManagers.UISetup_AddToToolbar(cbManagersAndReviewTools)
                    _cbrs.oCbrStandards.UISetup_AddToToolbar(cbManagersAndReviewTools)

                    Dim cbReviews As CommandBar = CommandbarGlobals.AddPopupMenu(g_dteMain, cbManagersAndReviewTools, "Reviews", True)

                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "CodeAnalyzer", "&Code Analyzer...", "Perform a Code Analysis", EResImage.eciCodeAnalyzer)
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "DesignerAnalyzer", "&Designer Analyzer...", "Open the Designer Analyzer", EResImage.eciDesignerAnalyzer)

                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "SpellingChecker", "&Spelling Checker...", "Check Spelling at a Specified Scope", EResImage.eciSpellingChecker, True)
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "ReviewStrings", "&Strings Review...", "Review Strings at a Specified Scope", EResImage.eciReviewStrings)
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Code Commenting Analyzer", EResImage.eciCodeCommentingConformity)
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "Statistics", "Stat&istics...", "Calculate Code Statistics", EResImage.eciCodeStatistics, True)

                    ' Results
                    cbReviews = CommandbarGlobals.AddPopupMenu(g_dteMain, cbManagersAndReviewTools, "Results")
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "CodeAnalyzerPane", "&Code Analyzer Results", "Shows or sets the focus to the 'Code Analyzer' Pane")
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "DesignerAnalyzerPane", "&Designer Analyzer Results", "Shows or sets the focus to the 'Designer Analyzer' Pane")
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "SpellingCheckerPane", "&Spelling Checker Results", "Shows or sets the focus to the 'Spelling Checker' Pane", , True)
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "ReviewStringsPane", "Strings Re&view Results", "Shows or sets the focus to the 'Strings Review' Pane")
                    CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbReviews, "CodeCommentingAnalyzerPane", "Co&de Commenting Analyzer Results", "Shows or sets the focus to the 'Code Commenting Analyzer' Pane")
                End If


                If Not cbDesignerEditTools Is Nothing Then
                    _cbrs.oCbrDesignerTools.UISetup_AddToToolbar(cbDesignerEditTools)
                End If

                _SetToolbarPosAndVisibility(cbIDETools)
                _SetToolbarPosAndVisibility(cbCodeEditTools)
                _SetToolbarPosAndVisibility(cbManagersAndReviewTools)
                _SetToolbarPosAndVisibility(cbDesignerEditTools)

            Catch exc As Exception
                Globals.Utils.ExceptionMessage("Exception while creating toolbars.", exc)
            End Try
        End Sub

        ''' <summary>
        ''' Docks the bar at the top in row 3 and shows it, leaving Top and Left unchanged. On Error
        ''' Resume Next lets the remaining assignments run if one is refused.
        ''' </summary>
        Private Sub _SetToolbarPosAndVisibility(ByVal toolbar As CommandBar)
            On Error Resume Next

            If Not toolbar Is Nothing Then
                With toolbar
                    .Position = Microsoft.VisualStudio.CommandBars.MsoBarPosition.msoBarTop
                    .RowIndex = 3
                    .Visible = True
                End With
            End If
        End Sub


    End Class

#End Region
End Namespace
